' Implements the stock-count (revision) document, in which each grid row pairs a counted Quantity
' with the StoreQuantity on hand, and the document records their difference as stock movement.
' LoadConfiguration decides whether differences are valued at purchase or sale prices, and the
' expression builders turn that choice into DataTable column expressions. Rows reach the grid in
' three ways: from the goods form, from other documents through LoadOperationFromDatabase, or from
' a saved document through GetDataForOperation. When lots are on, FillGoodLots and SplitByLots
' expand a good into one row per stocked lot, and each row gets a linked GoodLots child row that
' holds serial, dates and location. On save, GetOperationData converts each row with Ratio and
' computes the amount to write, FillQuantity queues store changes, and UpdateStore either defers
' to the base class or rewrites the store rows of the counted goods, optionally writing off
' uncounted goods through MakeCompleteRevision.
Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.CommonDatabase
Imports Telbebex.CommonDatabase.DBCommon
Imports Telbebex.Common.Operations
Imports Telbebex.Resources
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup

Namespace Operations

    ''' <summary>
    ''' Represents operations for physical inventory of goods
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Revision
        Inherits operations

#Region "Variables and properties"
        ''' <summary>Season price for revision operation</summary>
        ''' <remarks></remarks>
        Private revisionPrice As String

        ''' <summary>Season VAT for revision operation</summary>
        ''' <remarks></remarks>
        Private revisionVAT As EnVATType

        ''' <summary>Type of payment for revision</summary>
        ''' <remarks></remarks>
        Private revisionPaymentType As Setup.Configuration.TRevisionPaymentType

        ''' <summary>Selected date for loading</summary>
        ''' <remarks></remarks>
        Friend SelectedDate As Date
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="Revision" /> form
        ''' </summary>
        ''' <param name="dbApp">The operations database.</param>
        ''' <param name="dbRepl">The replication database.</param>
        ''' <param name="currentConfig">The current configuration.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, _
                              ByVal currentConfig As Setup.Configuration)
            ' Passes PriceIn as the price that discounts apply to, and GetOperationData and
            ' GetDataForOperation branch on that choice. Sign 1 and partner 1 are fixed for every
            ' revision. ClearOperation never resets PartnerID, so it stays 1 across cleared
            ' documents.
            MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceIn)
            m_operType = TOperType.Revision
            m_operSign = 1
            PartnerID = 1
            ' Set available options for current operation
            operOptions.HasPayment = True
            ' Lot splitting follows the global lots switch. LoadOperationFromDatabase reads
            ' Options.SplitLots to decide whether each loaded good is expanded into per-lot rows.
            operOptions.SplitLots = IsLotsActive
            ' Operation not supports read-only lots
            operOptions.ReadOnlyLots = False
            ' These starting values use purchase columns. LoadConfiguration later replaces
            ' calculationPrice with the price column chosen by the revision payment type.
            calculationPrice = "PriceIn"
            calculationVAT = "VatIn"
        End Sub
#End Region

        ''' <summary>
        ''' Adds the IsSplitted flag after the base columns exist. The default False means rows
        ''' created without a revision record still read as not split, which GetOperationRow and
        ''' GetSplittedState rely on when they read the column.
        ''' </summary>
        Protected Overrides Sub InitOperationTables()
            MyBase.InitOperationTables()

            Dim isSplittedColumn As New DataColumn("IsSplitted", GetType(Boolean))
            isSplittedColumn.DefaultValue = False
            OperationTable.Columns.Add(isSplittedColumn)
        End Sub

#Region "Functions and subs"

        ''' <summary>
        ''' Get revision form text (Revision or Revision operations journal)
        ''' </summary>
        ''' <returns>The form text</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetFormText() As String
            ' Returns the same resource in every state; the state-dependent text comes from
            ' GetCaptionText.
            Return Dictionary.GetResource("strRevisions")
        End Function

        ''' <summary>
        ''' Gets the caption text.
        ''' <returns>Caption text</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Function GetCaptionText() As String
            ' New and transformed documents, and every state other than Edit, get the plain
            ' operation title. Only Edit adds the document number and date.
            Select Case OperState
                Case TOperationState.New, TOperationState.Transformation
                    Return Dictionary.GetResource("strRevisionOp")
                Case TOperationState.Edit
                    ' The number is padded to ten digits, so document 42 shows as 0000000042,
                    ' followed by the date in short format from SystemDTFI.
                    Return Dictionary.GetResource("strEditRevisionCaption") & " " & _
                        Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & _
                           m_docDate.ToString("d", SystemDTFI)
                Case Else
                    Return Dictionary.GetResource("strRevisionOp")
            End Select
        End Function

        ''' <summary>
        ''' Gets the row sum calculation expression.
        ''' <returns>Row sum calculation expression</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionRowSum() As String
            ' Builds a DataTable expression for a row's value: the counted surplus or shortage,
            ' times the currency rate, times the column named by revisionPrice. With Quantity 10,
            ' StoreQuantity 7, CurrencyRate 1.5 and the price column at 4, the row sum is 3 * 1.5
            ' * 4 = 18. A shortage gives a negative sum. The field is set in LoadConfiguration and
            ' can be switched by GetExpressionDisplaySum.
            Return "(Quantity - StoreQuantity) * CurrencyRate * " & revisionPrice
        End Function

        ''' <summary>
        ''' Gets the expression used for painting differently prices.
        ''' <returns>The paint price expression</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionPaintPrice() As String
            ' Highlights rows whose purchase price is above the sale price. It always compares
            ' these two columns, whatever revisionPrice holds.
            Return "PriceIn > PriceOut"
        End Function

        ''' <summary>
        ''' Gets the display operation sum calculation expression.
        ''' <returns>Display row sum calculation expression</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionDisplaySum() As String
            ' When delivery prices are hidden, the field itself is switched to PriceOut, not just
            ' this expression. A row sum expression built afterwards therefore also uses PriceOut
            ' until LoadConfiguration runs again.
            If Config.HideDeliveryPrices Then
                revisionPrice = "PriceOut"
            End If
            ' Unlike the row sum, the displayed sum omits CurrencyRate and stays in the row's own
            ' currency. Quantity 10, StoreQuantity 7 and price 4 display 12.
            Return "(Quantity - StoreQuantity) * " & revisionPrice
        End Function

        ''' <summary>
        ''' Gets the operation VAT sum calculation expression.
        ''' <returns>VAT Sum value calculation expression</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionVATSum() As String
            ' The enum member's name is used as the column name, so the VATIn or VATOut column
            ' supplies the per-unit VAT. The difference is scaled by the currency rate, as in the
            ' row sum.
            Return "(Quantity - StoreQuantity) * CurrencyRate * " & revisionVAT.ToString()
        End Function

        ''' <summary>
        ''' Gets the display operation VAT sum calculation expression.
        ''' <returns>Display VAT sum calculation expression</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionDisplayVAT() As String
            ' The same switch as in the display sum applies here: revisionVAT is overwritten with
            ' VATOut when delivery prices are hidden, which changes later VAT sum expressions too.
            If Config.HideDeliveryPrices Then
                revisionVAT = EnVATType.VATOut
            End If
            ' Display VAT stays in the row currency, without CurrencyRate.
            Return "(Quantity - StoreQuantity) * " & revisionVAT.ToString()
        End Function

        Friend Overrides Function GetSerializationFileName() As String
            ' Returns one fixed name in every state, which the base class uses for serialization.
            Return "RevisionForm"
        End Function

        ''' <summary>
        ''' Get help keyword for current state
        ''' <returns>The help file keyword.</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Function GetHelpKeyword() As String
            ' Edit state has its own help topic. Every other state reuses the operation caption
            ' resource as the keyword.
            Select Case OperState
                Case TOperationState.New, TOperationState.Transformation
                    Return Dictionary.GetResource("strRevisionOp")
                Case TOperationState.Edit
                    Return Dictionary.GetResource("strHelpEditRevision")
                Case Else
                    Return Dictionary.GetResource("strRevisionOp")
            End Select
        End Function

        ''' <summary>
        ''' Gets columns specific only for this operation
        ''' <returns>Columns specific only for this operation</returns>
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Function GetSpecificColumns() As String()
            ' StoreQuantity is offered as an extra column only while a new, transformed or copied
            ' count is being entered with quantities visible. Hidden quantities and Edit state
            ' show only the two price columns.
            If m_config.HideQuantityInGoods = True Then
                Return New String() {"PriceIn", "PriceOut"}
            ElseIf OperState = TOperationState.Edit Then
                Return New String() {"PriceIn", "PriceOut"}
            Else
                Return New String() {"StoreQuantity", "PriceIn", "PriceOut"}
            End If
        End Function

        ''' <summary>
        ''' Gets the operation icon for this operation.
        ''' </summary>
        ''' <returns>The operation icon</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetOperationIcon() As Icon
            Return RM.GetObject("IconRevision", CultureInfo.InvariantCulture)
        End Function
        ''' <summary>
        ''' Gets read-only columns for current operation state.
        ''' </summary>
        ''' <returns>read-only columns for current operation state</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetReadOnlyColumns() As String()
            ' Collects the columns the user may not edit. The identity columns and DisplaySum are
            ' locked in every state.
            Dim allowedColumns As New List(Of String)
            allowedColumns.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum"})
            ' When sale prices cannot be changed, PriceOut is locked in every state. Later
            ' branches may add it again, so the array can hold it twice.
            If m_config.AllowChangeSalePrice = False Then allowedColumns.Add("PriceOut")
            Select Case m_operState
                Case TOperationState.New, TOperationState.Transformation, TOperationState.Copy
                    ' While counting, the stock figure comes from the store and is locked. In
                    ' Ukraine PriceOut is locked too, even where sale price changes are allowed.
                    allowedColumns.Add("StoreQuantity")
                    If m_config.Country = TCountry.Ukraine Then allowedColumns.Add("PriceOut")
                Case Else
                    ' In Edit and other states the description, both prices, currency and lot name
                    ' are locked as well. Quantity is not in the list and stays editable.
                    allowedColumns.AddRange(New String() {"Name", "Measure", "PriceIn", "PriceOut", "Currency", "LotName"})
            End Select

            ' The list becomes a new array, so later changes to it do not affect the result.
            Return allowedColumns.ToArray
        End Function

        Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
            ' Catalogue prices are rewritten only for new, transformed or copied counts. Edit and
            ' all other states leave prices untouched.
            Select Case OperState
                Case TOperationState.New, TOperationState.Transformation, TOperationState.Copy
                    Dim mySQLQuery As String

                    Dim goodID As Integer
                    Dim goodPackRatio As Double
                    Dim currencyRate As Double = CDbl(OperationTable.Rows(rowIndex)("CurrencyRate"))
                    Dim priceIn, priceOut As Double
                    ' Only rows whose counted amount, multiplied by Ratio, differs from the stock
                    ' figure update prices. With Quantity 3, Ratio 12 and StoreQuantity 36 the
                    ' difference is 0, and the good keeps its catalogue prices.
                    If CDbl(OperationTable.Rows(rowIndex)("Quantity")) * _
                        CDbl(OperationTable.Rows(rowIndex)("Ratio")) - _
                            CDbl(OperationTable.Rows(rowIndex)("StoreQuantity")) <> 0 Then
                        goodID = CInt(OperationTable.Rows(rowIndex)("GoodID"))
                        goodPackRatio = CDbl(OperationTable.Rows(rowIndex)("Ratio"))
                        currencyRate = CDbl(OperationTable.Rows(rowIndex)("CurrencyRate"))
                        ' The purchase price is converted with the row's currency rate and then
                        ' divided by Ratio, so a converted pack price of 24 with Ratio 12 is
                        ' stored as 2. The sale price is divided by Ratio without currency
                        ' conversion.
                        priceIn = RecalculatePrice(CDbl(OperationTable.Rows(rowIndex)("PriceIn")), currencyRate)
                        priceIn /= goodPackRatio
                        priceOut = CDbl(OperationTable.Rows(rowIndex)("PriceOut")) / goodPackRatio

                        Dim priceGroupColumn As String
                        ' Picks which of the ten sale price columns receives PriceOut; any other
                        ' group value falls back to PriceOut2. The column name can only be one of
                        ' these literals, which is why it is concatenated into the SQL while the
                        ' values stay parameters.
                        Select Case m_priceGroupToUpdate
                            Case GoodPriceGroup.PriceOut1
                                priceGroupColumn = "PriceOut1"
                            Case GoodPriceGroup.PriceOut2
                                priceGroupColumn = "PriceOut2"
                            Case GoodPriceGroup.PriceOut3
                                priceGroupColumn = "PriceOut3"
                            Case GoodPriceGroup.PriceOut4
                                priceGroupColumn = "PriceOut4"
                            Case GoodPriceGroup.PriceOut5
                                priceGroupColumn = "PriceOut5"
                            Case GoodPriceGroup.PriceOut6
                                priceGroupColumn = "PriceOut6"
                            Case GoodPriceGroup.PriceOut7
                                priceGroupColumn = "PriceOut7"
                            Case GoodPriceGroup.PriceOut8
                                priceGroupColumn = "PriceOut8"
                            Case GoodPriceGroup.PriceOut9
                                priceGroupColumn = "PriceOut9"
                            Case GoodPriceGroup.PriceOut10
                                priceGroupColumn = "PriceOut10"
                            Case Else
                                priceGroupColumn = "PriceOut2"
                        End Select
                        mySQLQuery = "UPDATE goods SET PriceIn = ?, " & _
                            priceGroupColumn & " = ? WHERE ID = ?"
                        ' Updates the good's catalogue row, so the new prices apply to the good as
                        ' a whole, not to one lot.
                        dbOperations.ExecuteNonQuery(mySQLQuery, priceIn, priceOut, goodID)

                        ' Without lots, every store row of the good, at every object, gets the new
                        ' purchase price. With lots, store prices are left as they are.
                        If Not IsLotsActive Then
                            mySQLQuery = "UPDATE store SET Price = ?" & _
                                " WHERE GoodID = ?"

                            dbOperations.ExecuteNonQuery(mySQLQuery, priceIn, goodID)
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Checks general operation validation before save operation.
        ''' </summary>
        ''' <returns>True - success; False - fail</returns>
        ''' <remarks></remarks>
        Public Overrides Function Validate() As Boolean
            ' With lots active, only lot references are refreshed. Each named row with a positive
            ' GoodID takes the lot ID returned by GetOperationLots, and the method returns True
            ' without running the base validation.
            If IsLotsActive Then
                Dim row As Integer
                Dim lotID As Integer

                For row = 0 To OperationTable.Rows.Count - 1
                    If Not String.IsNullOrEmpty(OperationTable.Rows(row)("Name").ToString().Trim) AndAlso CInt(OperationTable.Rows(row)("GoodID")) > 0 AndAlso IsLotsActive Then
                        lotID = GetOperationLots(OperationTable.Rows(row))
                        ' The row is written only when the lot ID really differs, so unchanged
                        ' rows do not become modified.
                        If lotID <> CInt(OperationTable.Rows(row)("LotID")) Then
                            OperationTable.Rows(row)("LotID") = lotID
                        End If
                    End If
                Next
                Return True
            Else
                ' Without lots, the table is passed through GroupSimilarItems before the base
                ' validation runs on it.
                GroupSimilarItems()
                Return MyBase.Validate
            End If
        End Function

        Protected Overrides Function ValidateAndInsertData(ByVal rowData As OperationData) As Boolean
            ' In Edit, GetOperationData leaves Quantity as the full counted amount times Ratio, so
            ' a row is written only while it still differs from StoreQuantity. Unchanged rows
            ' return False and are not inserted. New documents insert every row, because their
            ' Quantity already holds the difference.
            If OperState = TOperationState.Edit Then
                If rowData.Quantity <> rowData.StoreQuantity Then
                    InsertOperationData(rowData)
                End If
                Return (rowData.Quantity <> rowData.StoreQuantity)
            Else
                InsertOperationData(rowData)
                Return True
            End If
        End Function

        ''' <summary>
        ''' Checks general operation validation for a specified row.
        ''' </summary>
        ''' <param name="rowIndex">Row number for validation</param>
        ''' <returns>True - success; False - fail</returns>
        ''' <remarks></remarks>
        Protected Overrides Function GeneralValidation(ByVal rowIndex As Integer) As Boolean
            Dim row As DataRow = OperationTable.Rows(rowIndex)
            Dim discount As Double = CDbl(row("Discount"))

            ' Negative counts are rejected only while a new, transformed or copied count is
            ' entered. In Edit, Quantity holds the saved movement, which is negative for a
            ' shortage, so it is not checked.
            Select Case m_operState
                Case TOperationState.New, TOperationState.Transformation, TOperationState.Copy
                    If (CDbl(row("Quantity")) < 0) Then
                        ' Records the failing cell and a message naming the good, for the caller
                        ' to show.
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format(Dictionary.GetResource( _
                                                   "strInvalidNegativeQtty"), row("Name"))
                        Return False
                    End If
            End Select

            ' Success clears any earlier error, so a stale row index is not reported.
            m_invalidData.RowIndex = -1
            m_invalidData.ColumnName = String.Empty
            m_invalidData.Message = String.Empty
            Return True
        End Function

        ''' <summary>
        ''' Deletes operation changes and annul it.
        ''' </summary>
        ''' <param name="acct">The account number.</param>
        ''' <returns>True - success; False - fail</returns>
        ''' <remarks></remarks>
        Public Overrides Function DeleteOperation(ByVal acct As Integer) As Boolean
            ' Annulment is left entirely to the base class; the override adds nothing.
            Return MyBase.DeleteOperation(acct)
        End Function

        ''' <summary>
        ''' Fills the quantity fields.
        ''' Quantities in revision are different: 
        ''' we fill StoreQuantity from store table
        ''' Quantity field when adding in new operations is (Quantity - StoreQuantity)
        ''' </summary>
        ''' <param name="rowIndex">Current row index</param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
            ' update negative quantity 
            Dim newQuantityToInsert As Double
            ' For one grid row, computes how much to add to or remove from stock and passes it to
            ' FillUpdateTable. When the document moves to another object, it first queues a
            ' removal from the original object. Counted quantities are multiplied by Ratio before
            ' use.
            Dim oldQuantity As Double = 0.0
            Dim newQuantity As Double
            Dim storeQuantity As Double
            Dim goodID As Integer
            Dim goodName As String
            Dim packRatio As Double
            Dim updateData As New StoreRow

            goodID = CInt(OperationTable.Rows(rowIndex)("GoodID"))
            goodName = CStr(OperationTable.Rows(rowIndex)("Name"))
            packRatio = CDbl(OperationTable.Rows(rowIndex)("Ratio"))

            newQuantityToInsert = 0.0
            ' The counted amount is converted with the pack ratio, while StoreQuantity is used as
            ' it is. Both must be in the same units for the difference to be correct.
            newQuantity = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * packRatio ' + add if needed stock quantity to quantity
            storeQuantity = CDbl(OperationTable.Rows(rowIndex)("StoreQuantity"))  ' + add if needed stock quantity to quantity

            ' Without lots, the queued updates carry no lot name, lot price or lot ID.
            If Not IsLotsActive Then
                Select Case OperationTable.Rows(rowIndex).RowState
                    Case DataRowState.Added
                        'insert row in operation, set qtty (del)
                        newQuantityToInsert = newQuantity - storeQuantity
                    Case DataRowState.Modified
                        'update row in operation, set qtty (del)
                        oldQuantity = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                        ' Outside Edit, a modified row leaves the insert amount at 0, so only rows
                        ' in Edit move stock through this branch.
                        If m_operState = TOperationState.Edit Then
                            ' If the document's object changed, the whole old quantity is taken
                            ' from the original object and the whole new quantity goes to the
                            ' current one. For example, old 2 packs and new 3 packs of 12 queue
                            ' -24 at the original object and +36 at the new one.
                            If originalObjectID <> ObjectID Then 'first delete previous row from/to old/new object
                                updateData.rowIndex = rowIndex
                                updateData.objectID = originalObjectID
                                updateData.goodID = goodID
                                updateData.goodName = goodName
                                updateData.qttyToUpdate = -oldQuantity
                                updateData.storeQtty = storeQuantity
                                updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original))

                                FillUpdateTable(updateData)
                                'now the code for ADD row
                                newQuantityToInsert = newQuantity
                            Else
                                ' When the object is unchanged, only the change is queued: 36 - 24
                                ' = 12 in the example above.
                                newQuantityToInsert = newQuantity - oldQuantity
                            End If
                        End If
                    ' Deleted rows queue nothing here. The final call below still runs, with an
                    ' insert amount of 0.
                    Case DataRowState.Deleted
                        'first transformation N no lots - delete row, set qtty (del)
                    Case DataRowState.Unchanged
                        ' In Edit, untouched rows still move in full when the object changed.
                        ' Their quantity is removed from the original object and added to the new
                        ' one.
                        If m_operState = TOperationState.Edit AndAlso originalObjectID <> ObjectID Then
                            'row from loaded operation - for No Lots
                            updateData.rowIndex = rowIndex
                            updateData.objectID = originalObjectID
                            updateData.goodID = goodID
                            updateData.goodName = goodName
                            updateData.qttyToUpdate = -newQuantity
                            updateData.storeQtty = storeQuantity
                            updateData.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))

                            FillUpdateTable(updateData)
                            'now the code for ADD row
                            newQuantityToInsert = newQuantity
                        End If
                End Select

                'add new row in operation, set qtty (ins)
                updateData.rowIndex = rowIndex
                ' The final update always targets the current object and is queued for every row
                ' state, even when the amount is 0.
                updateData.objectID = ObjectID
                updateData.goodID = goodID
                updateData.goodName = goodName
                updateData.qttyToUpdate = newQuantityToInsert ' + add if needed stock quantity to quantity
                updateData.storeQtty = storeQuantity
                updateData.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))
                FillUpdateTable(updateData)
            Else
                ' With lots, store changes are tied to the lot name, lot ID and the lot's purchase
                ' price, so the price is first converted with currency rate and discount.
                Dim newPrice As Double = CDbl(OperationTable.Rows(rowIndex)("PriceIn"))
                Dim discount As Double = CDbl(OperationTable.Rows(rowIndex)("Discount"))
                Dim currencyRate As Double = CDbl(OperationTable.Rows(rowIndex)("CurrencyRate"))

                newPrice = RecalculatePrice(newPrice, currencyRate, discount)

                Dim lotName As String = CStr(OperationTable.Rows(rowIndex)("LotName"))
                Dim lotID As Integer = CInt(OperationTable.Rows(rowIndex)("LotID"))
                Dim lotPrice As Double = newPrice

                Select Case OperationTable.Rows(rowIndex).RowState
                    Case DataRowState.Added
                        'insert row in operation, set qtty (del)
                        newQuantityToInsert = newQuantity - storeQuantity
                    Case DataRowState.Modified
                        'update row in operation, set qtty (del)
                        oldQuantity = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))

                        Dim oldLotName As String = CStr(OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original))
                        ' lotPrice takes the row's original PriceIn here and is compared below
                        ' with the recalculated new price.
                        lotPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original))
                        Dim oldLotID As Integer = CInt(OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original))

                        ' Any change of lot name, lot ID or price is handled as leaving one lot
                        ' and entering another. The full old quantity is removed from the old lot
                        ' at the old price, then the full new quantity is added. Otherwise only
                        ' the change is queued.
                        If oldLotName <> lotName OrElse lotPrice <> newPrice OrElse oldLotID <> lotID Then
                            'first delete previous row from ObjectID
                            updateData.rowIndex = rowIndex
                            updateData.objectID = ObjectID
                            updateData.goodID = goodID
                            updateData.goodName = goodName
                            updateData.qttyToUpdate = -oldQuantity
                            updateData.lotName = oldLotName
                            updateData.lotPrice = lotPrice
                            updateData.lotID = oldLotID
                            updateData.storeQtty = storeQuantity
                            updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType", DataRowVersion.Original))

                            FillUpdateTable(updateData)
                            'now the code for ADD row
                            newQuantityToInsert = newQuantity
                        Else
                            newQuantityToInsert = newQuantity - oldQuantity
                        End If
                    Case DataRowState.Deleted
                        'first transformation YES lots - delete rows, set qtty (del)
                    Case DataRowState.Unchanged
                        'row from loaded operation - for YES lots...
                        If originalObjectID <> ObjectID Then
                            ' Unlike the no-lots branch, this move is not limited to Edit. Any
                            ' unchanged row is moved when ObjectID differs from originalObjectID,
                            ' and its full quantity is removed from the original object at the
                            ' current lot and price.
                            updateData.rowIndex = rowIndex
                            updateData.objectID = originalObjectID
                            updateData.goodID = goodID
                            updateData.goodName = goodName
                            updateData.qttyToUpdate = -newQuantity
                            updateData.lotName = lotName
                            updateData.lotPrice = lotPrice
                            updateData.lotID = lotID
                            updateData.storeQtty = storeQuantity
                            updateData.GoodType = CInt(OperationTable.Rows(rowIndex).Item("GoodType"))

                            FillUpdateTable(updateData)
                            'now the code for ADD row
                            newQuantityToInsert = newQuantity
                        End If
                End Select

                'add new row in operation, set qtty (ins)
                updateData.rowIndex = rowIndex
                ' The insert always uses the recalculated price and the current lot, so after a
                ' price change the stock is recorded at the new lot price.
                updateData.objectID = ObjectID
                updateData.goodID = goodID
                updateData.goodName = goodName
                updateData.qttyToUpdate = newQuantityToInsert
                updateData.lotName = lotName
                updateData.lotPrice = newPrice
                updateData.lotID = lotID
                updateData.storeQtty = storeQuantity
                updateData.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))
                FillUpdateTable(updateData)
            End If
        End Sub

        ''' <summary>
        ''' Inserts a new line in the database by given values
        ''' </summary>
        ''' <param name="rowData">OperationData structure that holds new operation data</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InsertOperationData(ByVal rowData As OperationData)
            MyBase.InsertOperationData(rowData)
        End Sub

        ''' <summary>
        ''' Gets the operation data from current row.
        ''' </summary>
        ''' <param name="rowToGet">Data row to get</param>
        ''' <returns>Operation data structure</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
            ' Converts a grid row into the record that is saved. Text fields are cut to 255
            ' characters, nulls become neutral defaults (good, currency and ratio 1, prices 0),
            ' and quantities and prices are converted with Ratio.
            Dim goodData As New OperationData
            ' StoreQuantity is read without a null check, so the column must hold a number.
            Dim storeQtty As Double = CDbl(rowToGet("StoreQuantity"))

            goodData.GoodID = CInt(IIf(IsDBNull(rowToGet("GoodID")), 1, rowToGet("GoodID")))
            goodData.Code = Truncate(CStr(IIf(IsDBNull(rowToGet("Code")), String.Empty, _
                               rowToGet("Code"))), 255)
            goodData.Barcode1 = Truncate(CStr(IIf(IsDBNull(rowToGet("Barcode1")), String.Empty, _
                                    rowToGet("Barcode1"))), 255)
            goodData.Catalog1 = Truncate(CStr(IIf(IsDBNull(rowToGet("Catalog1")), String.Empty, _
                                     rowToGet("Catalog1"))), 255)
            goodData.Name = Truncate(CStr(IIf(IsDBNull(rowToGet("Name")), String.Empty, _
                               rowToGet("Name"))), 255)
            goodData.Measure = Truncate(CStr(IIf(IsDBNull(rowToGet("Measure")), String.Empty, _
                                rowToGet("Measure"))), 255)
            goodData.Ratio = CDbl(IIf(IsDBNull(rowToGet("Ratio")), 1, rowToGet("Ratio")))
            ' In Edit the saved quantity is the full converted amount, which ValidateAndInsertData
            ' compares with StoreQuantity. Otherwise the difference is saved: 3 packs with Ratio
            ' 12 against StoreQuantity 30 saves 6.
            If OperState = TOperationState.Edit Then
                goodData.Quantity = CDbl(IIf(IsDBNull(rowToGet("Quantity")), 0, rowToGet("Quantity"))) * goodData.Ratio
            Else
                goodData.Quantity = CDbl(IIf(IsDBNull(rowToGet("Quantity")), 0, rowToGet("Quantity"))) * goodData.Ratio - storeQtty
            End If
            goodData.StoreQuantity = storeQtty
            goodData.Discount = CDbl(IIf(IsDBNull(rowToGet("Discount")), 0, rowToGet("Discount")))
            goodData.CurrencyID = CInt(IIf(IsDBNull(rowToGet("CurrencyID")), 1, rowToGet("CurrencyID")))
            goodData.CurrencyRate = CDbl(IIf(IsDBNull(rowToGet("CurrencyRate")), 1, rowToGet("CurrencyRate")))
            goodData.Currency = CStr(IIf(IsDBNull(rowToGet("Currency")), String.Empty, _
                                     rowToGet("Currency")))
            goodData.Note = Truncate(CStr(IIf(IsDBNull(rowToGet("Note")), String.Empty, _
                              rowToGet("Note"))), 255)

            ' RecalculatePrice applies the discount only to the price named by PriceToDiscount.
            ' The other price, or both when no price is discounted, is converted by currency rate
            ' alone. Each result is then divided by Ratio to give a per-unit price.
            Select Case PriceToDiscount
                Case DiscountedPrice.PriceIn
                    goodData.PriceIn = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn"))), _
                                goodData.CurrencyRate, goodData.Discount) / goodData.Ratio
                    goodData.PriceOut = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut"))), _
                                goodData.CurrencyRate) / goodData.Ratio
                Case DiscountedPrice.PriceOut
                    goodData.PriceIn = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn"))), _
                                goodData.CurrencyRate) / goodData.Ratio
                    goodData.PriceOut = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut"))), _
                                goodData.CurrencyRate, goodData.Discount) / goodData.Ratio
                Case DiscountedPrice.None
                    goodData.PriceIn = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn"))), _
                                goodData.CurrencyRate) / goodData.Ratio
                    goodData.PriceOut = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut"))), _
                                goodData.CurrencyRate) / goodData.Ratio
                Case Else
                    goodData.PriceIn = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn"))), _
                                goodData.CurrencyRate) / goodData.Ratio
                    goodData.PriceOut = RecalculatePrice( _
                                CDbl(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut"))), _
                                goodData.CurrencyRate) / goodData.Ratio
            End Select
            ' VAT amounts are scaled by the same currency rate and ratio as the prices. VATValue
            ' stays a rate and is copied unchanged.
            goodData.VATIn = CDbl(IIf(IsDBNull(rowToGet("VATIn")), 0, rowToGet("VATIn"))) * goodData.CurrencyRate / goodData.Ratio
            goodData.VATOut = CDbl(IIf(IsDBNull(rowToGet("VATOut")), 0, rowToGet("VATOut"))) * goodData.CurrencyRate / goodData.Ratio
            goodData.VATValue = CDbl(IIf(IsDBNull(rowToGet("VATValue")), 0, rowToGet("VATValue")))

            If IsLotsActive Then
                ' A row without a lot name gets NA, the same value GetDefaultLot returns. Lot ID 0
                ' is raised to 1, so a saved row never refers to lot 0.
                goodData.Lot = Truncate(CStr(IIf(IsDBNull(rowToGet("LotName")), _
                                              "NA", _
                                         rowToGet("LotName"))), 255)
                goodData.LotID = CInt(IIf(IsDBNull(rowToGet("LotID")), 1, rowToGet("LotID")))
                If goodData.LotID = 0 Then goodData.LotID = 1 'If we have old zero lot => +1
            Else
                ' Without lots, every row is saved against lot 1 with a single space as its name,
                ' the same pair MakeCompleteRevision writes.
                goodData.Lot = " "
                goodData.LotID = 1
            End If

            Return goodData
        End Function

        ''' <summary>
        ''' Loads the operation data  Initiates revision operation from other operations.
        ''' </summary>
        ''' <param name="sourceOperType">type of the source operation.</param>
        ''' <param name="sourceDocNumbers">array of source document numbers.</param>
        ''' <remarks></remarks>
        Public Overrides Sub LoadOperationFromDatabase(ByVal sourceOperType As Common.CommonModule.TOperType, _
                                                ByVal sourceDocNumbers() As Integer)
            ' Turns the source documents into a new count. The Transformation state enables price
            ' updates, negative-quantity checks and the StoreQuantity column elsewhere in this
            ' class.
            m_operState = TOperationState.Transformation
            docSourceOperType = sourceOperType

            ' The source rows are read before the grid is cleared and arrive as OperationData
            ' items.
            Dim goodDataCollection As ArrayList = GetDataForTransformation(sourceDocNumbers)

            ' Clearing and then accepting changes leaves an empty table with nothing pending.
            ' Every row added below is therefore in the Added state, which FillQuantity treats as
            ' a new stock movement.
            OperationTable.Rows.Clear()
            If IsLotsActive Then
                m_lotsTable.Rows.Clear()
            End If
            ResetAutoIncrementColumn()
            OperationTable.AcceptChanges()

            Dim row As DataRow
            Dim splittedRowsCount, startRowNumber As Integer

            ' fill the operation table with data
            startRowNumber = 0

            ' With lots on, each good is loaded only once. SplitByLots fills a good's row from all
            ' of its stocked lots, so a second row for the same good would repeat those lots.
            Dim uniqueRows As New HashSet(Of Integer)

            ' Totals are suspended during the bulk load and calculated once at the end.
            SuspendTotalCalculationWhenAddingRow()
            For Each goodData As OperationData In goodDataCollection
                If IsLotsActive AndAlso uniqueRows.Contains(goodData.GoodID) Then
                    Continue For
                ElseIf IsLotsActive Then
                    uniqueRows.Add(goodData.GoodID)
                End If

                row = AddOperationRow(goodData)

                ' FillGoodLots must run before SplitByLots, which reads the lots that FillGoodLots
                ' stores for this good in m_usedLotsInOperation.
                If Options.SplitLots Then
                    'fill good lots for splitting

                    FillGoodLots(goodData.GoodID, goodData.GoodType)

                    ' startRowNumber is the index of the row just added, so the first lot
                    ' overwrites that row and any further lots are inserted after it. The return
                    ' value counts the inserted rows.
                    splittedRowsCount = SplitByLots(GetOperationRow(row), row, startRowNumber, True)
                End If
                PatchDataLoading(row)

                ' The next good starts after this row and its inserted lots. With splitting off,
                ' splittedRowsCount stays 0 and each good advances by one; a good split into three
                ' lots returns 2 and advances by 3.
                startRowNumber += splittedRowsCount + 1
            Next
            ResumeTotalCalculationWhenAddingRow()

            ' calculate totals
            CalculateTotal()
        End Sub

        ''' <summary>
        ''' After the base configuration is read, the revision payment type selects both the price
        ''' column and the VAT column used by every sum expression. Purchase payments and any
        ''' unknown type use the purchase side; sales payments use the sale side.
        ''' </summary>
        Protected Overrides Sub LoadConfiguration()
            MyBase.LoadConfiguration()

            revisionPaymentType = Config.RevisionPaymentType
            Select Case revisionPaymentType
                Case Setup.Configuration.TRevisionPaymentType.REVISION_PAYMENT_PURCHASE
                    revisionPrice = "PriceIn"
                    revisionVAT = EnVATType.VATIn
                Case Setup.Configuration.TRevisionPaymentType.REVISION_PAYMENT_SALES
                    revisionPrice = "PriceOut"
                    revisionVAT = EnVATType.VATOut
                Case Else
                    revisionPrice = "PriceIn"
                    revisionVAT = EnVATType.VATIn
            End Select
            ' calculationPrice follows the chosen column and replaces the PriceIn set in the
            ' constructor. calculationVAT is not changed here.
            calculationPrice = revisionPrice
        End Sub

        ''' <summary>
        ''' Fills the good lots to be used for splitting in revision
        ''' </summary>
        ''' <param name="goodID">good ID</param>
        ''' <param name="gType">the good type which is non inventoriable</param>
        ''' <remarks></remarks>
        Public Sub FillGoodLots(ByVal goodID As Integer, ByVal gType As GoodType)
            'Require non inventoriable good
            'Construct query for getting the lots for the good
            If IsNonInventoriableItem(gType) Then Exit Sub

            ' Non-inventoriable goods return before any query. They get no lots, and SplitByLots
            ' then leaves their row as it is.
            Dim tmpLotTable As DataRow
            Dim StoreQtty As Double
            Dim lReader As IDataReader

            ' Each lot's balance at the current object is the sum of its signed movements, rounded
            ' to six decimals, so a purchase of 10 and a sale of 4 give 6. HAVING drops lots that
            ' net to zero. The inner join with lots means movements whose LotID has no lots row
            ' are not counted.
            Dim mySQLQuery = "SELECT
                    o.Lot AS LotName,
                    o.PriceIn AS LotPrice,
                    O.LotID AS LotID,
                    ROUND(SUM(o.Qtty*o.Sign),6) AS LotQtty,
                    l.SerialNo AS SerialNo,
                    l.EndDate AS EndDate,
                    l.ProductionDate AS ProductionDate,
                    l.Location AS [Location]
                FROM
                    operations o, lots l
                WHERE 1=1
	                AND o.LotID = l.ID
	                AND o.ObjectID = ?
	                AND o.GoodID = ?
                GROUP BY o.Lot, o.PriceIn, o.LotID, l.SerialNo, l.EndDate, l.ProductionDate, l.Location
                HAVING ROUND(SUM(o.Qtty*o.Sign),6) <> 0
                "

            Dim orderStr As String
            ' Sort the lots according to the work method
            Select Case lotWorkType
                Case Setup.Configuration.TWorkMethod.WORK_METHOD_LIFO
                    orderStr = " ORDER BY MIN(o.UserRealTime) DESC"
                Case Setup.Configuration.TWorkMethod.WORK_METHOD_FEFO
                    orderStr = " ORDER BY ISNULL(l.EndDate, '2050-01-01'), l.EndDate ASC"
                Case Else
                    orderStr = " ORDER BY MIN(o.UserRealTime) ASC"
            End Select
            mySQLQuery &= orderStr

            ' The query filters by the document's ObjectID, so the object must be set before lots
            ' are filled.
            Dim parameters() As Object = {ObjectID, goodID}
            lReader = dbOperations.ExecuteReader(mySQLQuery, parameters)
            Try
                Do While lReader.Read()
                    ' StoreQtty, RemainingQtty and LotQtty all start at the lot's balance; only
                    ' the single-argument SplitByLots lowers RemainingQtty later. Rows are
                    ' appended and never cleared here, so calling this twice for one good lists
                    ' its lots twice.
                    tmpLotTable = m_usedLotsInOperation.NewRow()
                    StoreQtty = CDbl(lReader("LotQtty"))

                    tmpLotTable("GoodID") = goodID
                    tmpLotTable("StoreQtty") = StoreQtty
                    tmpLotTable("RemainingQtty") = StoreQtty
                    tmpLotTable("LotQtty") = StoreQtty
                    tmpLotTable("LotPrice") = CDbl(lReader("LotPrice"))

                    tmpLotTable("LotName") = lReader("LotName")
                    tmpLotTable("LotID") = lReader("LotID")

                    tmpLotTable("SerialNo") = lReader("SerialNo")
                    tmpLotTable("EndDate") = lReader("EndDate")
                    tmpLotTable("ProductionDate") = lReader("ProductionDate")
                    tmpLotTable("Location") = lReader("Location")
                    m_usedLotsInOperation.Rows.Add(tmpLotTable)
                Loop
            Finally
                ' The reader is closed in Finally, so a failing conversion of a row does not leave
                ' it open.
                If Not lReader Is Nothing Then
                    lReader.Close()
                    lReader.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Splits Revision operation rows by lots
        ''' </summary>
        ''' <param name="goodData">current good data</param>
        ''' <param name="rowToModify">row to modify</param>
        ''' <param name="insertPosition">new row's position if any new row has to be added </param>
        ''' <param name="isFromTransformation">True if adding rows from command transform operation; False if adding row from GoodForm; default = False</param>
        ''' <returns>Number of rows which has to be added</returns>
        ''' <remarks></remarks>
        Public Overrides Function SplitByLots(ByVal goodData As OperationData, ByVal rowToModify As _
                                        DataRow, ByVal insertPosition As Integer, Optional ByVal isFromTransformation As Boolean = False) As Integer
            ' Rewrites the given record once for each stocked lot of the good, in the order
            ' FillGoodLots stored them, and places each version in the grid. Quantity and
            ' StoreQuantity both take the lot balance, so each split row starts with no difference
            ' until a count is entered.
            Dim newRow As DataRow
            Dim dRowsCount As Integer
            'making columns for the already used stock
            Dim viewLots As New DataView(m_usedLotsInOperation)
            'Filter for current good
            viewLots.RowFilter = "GoodID = " & goodData.GoodID
            For Each drv As DataRowView In viewLots
                goodData.Quantity = CDbl(IIf(IsDBNull(drv("LotQtty")), 0, drv("LotQtty")))
                goodData.StoreQuantity = CDbl(IIf(IsDBNull(drv("StoreQtty")), 0, drv("StoreQtty")))
                goodData.PriceIn = CDbl(IIf(IsDBNull(drv("LotPrice")), 0, drv("LotPrice")))

                goodData.LotID = CInt(IIf(IsDBNull(drv("LotID")), 1, drv("LotID")))
                goodData.Lot = Truncate(CStr(IIf(IsDBNull(drv("LotName")), String.Empty, drv("LotName"))), 255)
                goodData.SerialNo = Truncate(CStr(IIf(IsDBNull(drv("SerialNo")), String.Empty, drv("SerialNo"))), 255)
                goodData.Location = CStr(IIf(IsDBNull(drv("Location")), String.Empty, drv("Location")))

                ' goodData must be a RevisionOperationData, as GetOperationRow returns; a plain
                ' OperationData fails this cast. The flag ends up in the IsSplitted column.
                CType(goodData, RevisionOperationData).IsSplitted = True

                ' A missing date becomes Date.MinValue, which ModifyOperationRow turns back into
                ' DBNull in the GoodLots row.
                If drv("EndDate") Is DBNull.Value Then
                    goodData.EndDate = Date.MinValue
                Else
                    goodData.EndDate = CDate(drv("EndDate"))
                End If
                If drv("ProductionDate") Is DBNull.Value Then
                    goodData.ProductionDate = Date.MinValue
                Else
                    goodData.ProductionDate = CDate(drv("ProductionDate"))
                End If


                ' While insertPosition still points inside the table, the existing row is
                ' overwritten; once it passes the end, new rows are inserted and counted. With the
                ' source row last in the table, lots A, B and C put A into it, insert B and C, and
                ' return 2.
                If insertPosition <= OperationTable.Rows.Count - 1 Then
                    ModifyOperationRow(rowToModify, goodData)
                    newRow = rowToModify
                Else
                    newRow = InsertOperationRow(goodData, insertPosition)
                    dRowsCount += 1
                End If
                ' insertPosition moves one past the row just placed, so the next lot lands after
                ' it.
                insertPosition += 1
                AddGoodLotsData(newRow, goodData)
            Next
            Return dRowsCount
        End Function

        ''' <summary>
        ''' Splits revision operation rows by lots
        ''' </summary>
        ''' <param name="goodData">The good_data</param>
        ''' <returns>The number of inserted rows - 1, or 0 if no row is added</returns>
        ''' <remarks></remarks>
        Protected Overrides Function SplitByLotsClone(ByVal goodData As OperationData, ByVal rowToModify As DataRow, ByVal insertPosition As Integer) As Integer
            ' Calls the base class's splitting directly, bypassing the revision override above,
            ' with isFromTransformation False.
            Return MyBase.SplitByLots(goodData, rowToModify, insertPosition, False)
        End Function

        ''' <summary>
        ''' Splits current row by lots
        ''' </summary>
        ''' <param name="goodData">The good_data</param>
        ''' <returns>The number of inserted rows - 1, or 0 if no row is added</returns>
        ''' <remarks></remarks>
        Public Overrides Function SplitByLots(ByVal goodData As OperationData) As Integer
            ' Appends one new row for each stocked lot of the good instead of reusing an existing
            ' row. Lots with a zero or negative balance are skipped, and a good without lots
            ' returns 0 and adds nothing.
            Dim newRow As DataRow
            Dim dRowsCount As Integer

            'making columns for the already used stock
            Dim viewLots As New DataView(m_usedLotsInOperation)
            'Filter for current good
            viewLots.RowFilter = "GoodID = " & goodData.GoodID
            For Each drv As DataRowView In viewLots
                goodData.Quantity = CDbl(IIf(IsDBNull(drv("LotQtty")), 0, drv("LotQtty")))
                goodData.StoreQuantity = CDbl(IIf(IsDBNull(drv("StoreQtty")), 0, drv("StoreQtty")))
                goodData.PriceIn = CDbl(IIf(IsDBNull(drv("LotPrice")), 0, drv("LotPrice")))

                goodData.LotID = CInt(IIf(IsDBNull(drv("LotID")), 1, drv("LotID")))
                goodData.Lot = Truncate(CStr(IIf(IsDBNull(drv("LotName")), String.Empty, drv("LotName"))), 255)
                goodData.SerialNo = Truncate(CStr(IIf(IsDBNull(drv("SerialNo")), String.Empty, drv("SerialNo"))), 255)
                goodData.Location = CStr(IIf(IsDBNull(drv("Location")), String.Empty, drv("Location")))

                CType(goodData, RevisionOperationData).IsSplitted = True

                If drv("EndDate") Is DBNull.Value Then
                    goodData.EndDate = Date.MinValue
                Else
                    goodData.EndDate = CDate(drv("EndDate"))
                End If
                If drv("ProductionDate") Is DBNull.Value Then
                    goodData.ProductionDate = Date.MinValue
                Else
                    goodData.ProductionDate = CDate(drv("ProductionDate"))
                End If
                If goodData.Quantity > 0 Then
                    newRow = AddOperationRow(goodData)
                    dRowsCount += 1
                    ' Marks the lot as used. RemainingQtty drops by the whole lot balance, so with
                    ' the equal starting values from FillGoodLots it reaches 0.
                    drv("RemainingQtty") = CDbl(IIf(IsDBNull(drv("RemainingQtty")), 0, drv("RemainingQtty"))) - CDbl(IIf(IsDBNull(drv("LotQtty")), 0, drv("LotQtty")))
                    AddGoodLotsData(newRow, goodData)
                End If
            Next
            Return dRowsCount
        End Function

        ''' <summary>
        ''' Gets the data for current operation.
        ''' </summary>
        ''' <param name="operType">Current operation type.</param>
        ''' <param name="acct">current operation account number</param>
        ''' <returns>List of operations data</returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetDataForOperation(ByVal operType As TOperType, ByVal acct As Integer) As ArrayList
            ' Reads a saved revision document row by row, takes the header from the first row and
            ' builds one RevisionOperationData for each stored row.
            Dim partnerVATIn, partnerVATOut As Double
            Dim mySQLQuery As String
            Dim operParameters() As Object
            Dim operReader As IDataReader = Nothing
            Dim goodDataCollection As New ArrayList
            Dim goodData As RevisionOperationData
            Dim headerData As Boolean = False

            ' Grouping includes operations.ID, so each stored row stays separate, and ORDER BY
            ' operations.ID keeps the saved order. StoreQuantity is a constant 0, while Quantity
            ' is the movement written at save time. The inner joins drop rows whose partner,
            ' object, user, good, currency, lot or VAT group is missing.
            mySQLQuery = "SELECT
                        operations.PartnerID AS PartnerID,
                        operations.ObjectID AS ObjectID,
                        operations.OperatorID AS OperatorID,
                        partners.Company AS PartnerCompany,
                        objects.Name AS ObjectName,
                        users.Name AS OperatorName,
                        operations.Qtty AS Quantity,
                        0 AS StoreQuantity,
                        operations.GoodID AS GoodID,
                        goods.Code AS GoodCode,
                        goods.Barcode1 AS [Barcode],
                        goods.Catalog1 AS [Catalog],
                        goods.Name AS GoodName,
                        goods.Measure1 AS GoodMeasure,
                        goods.Ratio AS ItemRatio,
                        operations.Lot AS LotName,
                        operations.LotID AS LotID,
                        operations.PriceIn AS PriceIn,
                        operations.PriceOut AS PriceOut,
                        operations.Discount AS Discount,
                        (vatgroups.VATValue / 100) AS VATVAlue,
                        operations.VATIn AS VATIn,
                        operations.VATOut AS VATOut,
                        operations.Date AS [Date],
                        operations.Note AS DocNote,
                        operations.CurrencyID,
                        currencies.Currency AS [Currency],
                        lots.SerialNo AS SerialNo,
                        lots.EndDate AS EndDate,
                        lots.ProductionDate AS ProductionDate,
                        lots.Location AS [Location]
                    FROM
                        operations, partners, objects, users, goods, currencies, lots, vatgroups
                    WHERE 1=1
                        AND operations.PartnerID = partners.ID
                        AND operations.ObjectID = objects.ID
                        AND operations.OperatorID = users.ID
                        AND operations.GoodID = goods.ID
                        AND operations.CurrencyID = currencies.ID
                        AND operations.OperType = ?
                        AND operations.Acct = ?
                        AND operations.LotID = lots.ID
                        AND vatgroups.ID = goods.TaxGroup
                    GROUP BY
                        operations.PartnerID, operations.ObjectID, operations.OperatorID, partners.Company, objects.Name, users.Name, operations.Qtty, operations.GoodID, goods.Code, goods.Barcode1, goods.Catalog1, goods.Name, goods.Measure1, goods.Ratio, operations.PriceIn, operations.PriceOut, operations.Discount, (vatgroups.VATValue / 100), operations.VATIn, operations.VATOut, operations.Date, operations.Note, operations.CurrencyID, currencies.Currency, operations.ID, operations.Lot, operations.LotID, lots.SerialNo, lots.EndDate, lots.ProductionDate, lots.Location
                    ORDER BY operations.ID"

            ' The operation type and document number are passed as parameters rather than
            ' concatenated into the SQL.
            operParameters = New Object() {CInt(operType), acct}

            Try
                operReader = dbOperations.ExecuteReader(mySQLQuery, operParameters)

                Do While operReader.Read()
                    If Not headerData Then
                        ' Header fields come only from the first row read.
                        PartnerID = CInt(IIf(IsDBNull(operReader("PartnerID")), 1, operReader("PartnerID")))
                        ObjectID = CInt(IIf(IsDBNull(operReader("ObjectID")), 1, operReader("ObjectID")))
                        OperatorID = CInt(IIf(IsDBNull(operReader("OperatorID")), 1, operReader("OperatorID")))
                        ' originalObjectID keeps the loaded object, so FillQuantity can tell when
                        ' the document is moved to another object.
                        originalObjectID = ObjectID

                        m_partnerName = Truncate(CStr(IIf(IsDBNull(operReader("PartnerCompany")), _
                                                          String.Empty, _
                                                          operReader("PartnerCompany"))), 255)
                        m_objectName = Truncate(CStr(IIf(IsDBNull(operReader("ObjectName")), _
                                                         String.Empty, _
                                                         operReader("ObjectName"))), 255)
                        m_operatorName = Truncate(CStr(IIf(IsDBNull(operReader("OperatorName")), _
                                                           String.Empty, _
                                                           operReader("OperatorName"))), 255)
                        ' A missing date falls back to today's date.
                        m_docDate = CDate(IIf(IsDBNull(operReader("Date")), Date.Now.Date, operReader("Date")))
                        ' m_docNumber takes acct, and the annulment path below builds the reserved
                        ' number key from it.
                        m_docNumber = acct

                        DocNote = Truncate(CStr(IIf(IsDBNull(operReader("DocNote")), _
                                                     String.Empty, _
                                                     operReader("DocNote"))), 255)
                        headerData = True
                    End If

                    goodData = New RevisionOperationData()
                    goodData.IsSplitted = False
                    goodData.GoodID = CInt(IIf(IsDBNull(operReader("GoodID")), 1, operReader("GoodID")))
                    goodData.Code = Truncate(CStr(IIf(IsDBNull(operReader("GoodCode")), _
                                                       String.Empty, _
                                                       operReader("GoodCode"))), 255)
                    goodData.Barcode1 = Truncate(CStr(IIf(IsDBNull(operReader("Barcode")), _
                                                           String.Empty, _
                                                           operReader("Barcode"))), 255)
                    goodData.Catalog1 = Truncate(CStr(IIf(IsDBNull(operReader("Catalog")), _
                                                           String.Empty, _
                                                           operReader("Catalog"))), 255)
                    goodData.Name = Truncate(CStr(IIf(IsDBNull(operReader("GoodName")), _
                                                       String.Empty, _
                                                       operReader("GoodName"))), 255)
                    goodData.Measure = Truncate(CStr(IIf(IsDBNull(operReader("GoodMeasure")), _
                                                          String.Empty, _
                                                          operReader("GoodMeasure"))), 255)
                    ' The catalogue ratio goes into ItemRatio; Ratio itself is not set from the
                    ' query.
                    goodData.ItemRatio = CDbl(IIf(IsDBNull(operReader("ItemRatio")), _
                                                  1, _
                                                  operReader("ItemRatio")))
                    goodData.Quantity = CDbl(IIf(IsDBNull(operReader("Quantity")), 0, operReader("Quantity")))

                    ' Negating the constant 0 leaves StoreQuantity at 0 for every loaded row.
                    goodData.StoreQuantity = -CDbl(IIf(IsDBNull(operReader("StoreQuantity")), _
                                                   0, _
                                                   operReader("StoreQuantity")))

                    goodData.PriceIn = CDbl(IIf(IsDBNull(operReader("PriceIn")), 0, _
                                                                operReader("PriceIn")))
                    goodData.PriceOut = CDbl(IIf(IsDBNull(operReader("PriceOut")), 0, _
                                                                operReader("PriceOut")))
                    goodData.Discount = CDbl(IIf(IsDBNull(operReader("Discount")), 0, operReader("Discount")))

                    goodData.VATValue = CDbl(IIf(IsDBNull(operReader("VATValue")), 0, operReader("VATValue")))
                    goodData.VATIn = CDbl(IIf(IsDBNull(operReader("VATIn")), 0, operReader("VATIn")))
                    goodData.VATOut = CDbl(IIf(IsDBNull(operReader("VATOut")), 0, operReader("VATOut")))
                    goodData.CurrencyID = CInt(IIf(IsDBNull(operReader("CurrencyID")), 1, operReader("CurrencyID")))
                    goodData.Currency = Truncate(CStr(IIf(IsDBNull(operReader("Currency")), _
                                                           String.Empty, _
                                                           operReader("Currency"))), 255)
                    goodData.Note = Truncate(CStr(IIf(IsDBNull(operReader("DocNote")), String.Empty, _
                                                      operReader("DocNote"))), 255)

                    ' Lot details are read only when lots are active. Otherwise LotID, Lot and the
                    ' dates keep the record's defaults.
                    If IsLotsActive Then
                        goodData.LotID = CInt(IIf(IsDBNull(operReader("LotID")), 1, operReader("LotID")))
                        goodData.Lot = Truncate(CStr(IIf(IsDBNull(operReader("LotName")), _
                                                              "NA", _
                                                              operReader("LotName"))), 255)
                        goodData.SerialNo = Truncate(CStr(IIf(IsDBNull(operReader("SerialNo")), _
                                                                     String.Empty, _
                                                                     operReader("SerialNo"))), 255)
                        goodData.Location = CStr(IIf(IsDBNull(operReader("Location")), _
                                                                     String.Empty, _
                                                                     operReader("Location")))
                        If operReader("EndDate") Is DBNull.Value Then
                            goodData.EndDate = Date.MinValue
                        Else
                            goodData.EndDate = CDate(operReader("EndDate"))
                        End If

                        If operReader("ProductionDate") Is DBNull.Value Then
                            goodData.ProductionDate = Date.MinValue
                        Else
                            goodData.ProductionDate = CDate(operReader("ProductionDate"))
                        End If
                    End If

                    ' GetOriginalPrice is applied, with the row's discount, to the price named by
                    ' priceToDiscount, which is the same price GetOperationData discounts when
                    ' saving.
                    Select Case priceToDiscount
                        Case DiscountedPrice.PriceIn
                            goodData.PriceIn = GetOriginalPrice(goodData.PriceIn, goodData.Discount)
                        Case DiscountedPrice.PriceOut
                            goodData.PriceOut = GetOriginalPrice(goodData.PriceOut, goodData.Discount)
                    End Select

                    goodDataCollection.Add(goodData)

                    ' The VAT totals over all rows decide below whether the document keeps its VAT
                    ' flag.
                    partnerVATIn += goodData.VATIn
                    partnerVATOut += goodData.VATOut
                Loop
            Catch ex As InvalidCastException
                ' An InvalidCastException while reading leads to annulling the whole document. Its
                ' stock effect is reversed, its rows, payments and number reservation are deleted,
                ' and the annulment is logged. The rows read before the failure are still returned
                ' afterwards.
                If Not operReader Is Nothing Then
                    operReader.Close()
                End If

                Try
                    ' Sums the stored quantity for each good and object of this document.
                    mySQLQuery = "SELECT GoodID, ObjectID, SUM(Qtty) AS Qtty FROM Operations WHERE OperType = ? And Acct = ? GROUP BY GoodID, ObjectID"
                    Dim deletedGoods As DataTable = dbOperations.ExecuteDataset(mySQLQuery, CInt(operType), acct).Tables(0).Copy()
                    For Each row As DataRow In deletedGoods.Rows
                        ' Each summed quantity is subtracted from the good's store row at the
                        ' current ObjectID.
                        dbOperations.ExecuteNonQuery( _
                                   "UPDATE store SET Qtty = Qtty - ? WHERE GoodID=? AND ObjectID=?", _
                                   CDbl(row("Qtty")), CInt(row("GoodID")), ObjectID)
                    Next

                    ' m_isDeleteOperation is raised only around DeleteRowsFromOperations and
                    ' lowered right after it.
                    m_isDeleteOperation = True
                    DeleteRowsFromOperations(operType, acct)
                    m_isDeleteOperation = False

                    mySQLQuery = "DELETE FROM payments WHERE Acct = ? AND OperType = ?"
                    dbOperations.ExecuteNonQuery(mySQLQuery, acct, CInt(operType))

                    mySQLQuery = "DELETE FROM nextacct WHERE NextAcct = ?"
                    ' The reserved number key is the type prefix followed by m_docNumber.
                    operParameters = New Object() {GetPrefix(operType) & m_docNumber}
                    dbOperations.ExecuteNonQuery(mySQLQuery, operParameters)

                    dbOperations.ApplicationLog(GetResourceString("strAnnulment") & _
                                                " - " & GetCaptionText(), Config.ActiveUserID)
                Catch exc As Exception
                    Throw

                End Try
                ' Set only after the cleanup succeeds. An error in the cleanup is rethrown, and
                ' this line is skipped.
                isLogicalDeleting = True
            Catch otherEx As Exception
                Throw
            Finally
                ' The reader is closed on every path, including the rethrown ones.
                If Not operReader Is Nothing Then
                    operReader.Close()
                End If
            End Try
            ' If no row carried any VAT, VATFlag is cleared. An empty document clears it too.
            If partnerVATIn = 0 AndAlso partnerVATOut = 0 Then VATFlag = 0
            Return goodDataCollection
        End Function

        ''' <summary>
        ''' Adds new row in operation table
        ''' </summary>
        ''' <param name="opData">The operation data structure</param>
        ''' <returns>The newly added row</returns>
        ''' <remarks></remarks>
        Public Overrides Function AddOperationRow(ByVal opData As OperationData) As DataRow
            ' skipCalculateTotal is held True while the row is filled and is reset in Finally,
            ' even if filling throws.
            Dim row As DataRow = OperationTable.NewRow()
            Try
                skipCalculateTotal = True

                ' IsSplitted is copied only from a RevisionOperationData; any other record type
                ' gives False.
                Dim revisionData As RevisionOperationData = TryCast(opData, RevisionOperationData)
                FillBaseDataInOperationRow(row, opData)
                If Not revisionData Is Nothing Then
                    row("IsSplitted") = revisionData.IsSplitted
                Else
                    row("IsSplitted") = False
                End If
                ' The row is added to the table before the lot columns are set, so those writes
                ' are ordinary edits of a row already in the table.
                OperationTable.Rows.Add(row)

                If IsLotsActive Then
                    ' A Nothing serial or location is replaced by an empty string on the record
                    ' itself before it is copied to the GoodLots row.
                    If opData.SerialNo Is Nothing Then opData.SerialNo = String.Empty
                    If opData.Location Is Nothing Then opData.Location = String.Empty
                    row("LotName") = opData.Lot
                    row("LotID") = opData.LotID

                    'add goodlots data
                    Dim goodLotsRow As DataRow = m_lotsTable.NewRow()
                    ' The GoodLots row is linked to the grid row through RowNumber.
                    ' GetOperationRow and ModifyOperationRow later reach it with
                    ' GetChildRows("GoodLots").
                    goodLotsRow("OperationID") = row("RowNumber")
                    goodLotsRow("GoodID") = opData.GoodID
                    goodLotsRow("SerialNo") = opData.SerialNo
                    goodLotsRow("EndDate") = opData.EndDate
                    goodLotsRow("ProductionDate") = opData.ProductionDate
                    goodLotsRow("Location") = opData.Location
                    m_lotsTable.Rows.Add(goodLotsRow)
                End If

                ' Totals are recalculated for each row unless a bulk load has suspended them.
                If Not suspendFlag Then CalculateTotal()
                Return row
            Finally
                skipCalculateTotal = False
            End Try
        End Function

        ''' <summary>
        ''' Inserts new row in operation table at specified position
        ''' </summary>
        ''' <param name="opData">The operation data structure</param>
        ''' <param name="insertPos">The row position</param>
        ''' <returns>The newly added row</returns>
        ''' <remarks></remarks>
        Public Overrides Function InsertOperationRow(ByVal opData As OperationData, ByVal insertPos As Integer) As DataRow
            ' Follows the same steps as AddOperationRow, except that the row is placed at
            ' insertPos. SerialNo and Location are copied to the GoodLots row without replacing
            ' Nothing.
            Dim row As DataRow = OperationTable.NewRow()
            Try
                skipCalculateTotal = True

                Dim revisionData As RevisionOperationData = TryCast(opData, RevisionOperationData)
                FillBaseDataInOperationRow(row, opData)
                If Not revisionData Is Nothing Then
                    row("IsSplitted") = revisionData.IsSplitted
                Else
                    row("IsSplitted") = False
                End If
                OperationTable.Rows.InsertAt(row, insertPos)

                If IsLotsActive Then
                    row("LotName") = opData.Lot
                    row("LotID") = opData.LotID

                    'add goodlots data
                    Dim goodLotsRow As DataRow = m_lotsTable.NewRow()
                    goodLotsRow("OperationID") = row("RowNumber")
                    goodLotsRow("GoodID") = opData.GoodID
                    goodLotsRow("SerialNo") = opData.SerialNo
                    goodLotsRow("EndDate") = opData.EndDate
                    goodLotsRow("ProductionDate") = opData.ProductionDate
                    goodLotsRow("Location") = opData.Location
                    m_lotsTable.Rows.Add(goodLotsRow)
                End If

                ' As in AddOperationRow, totals wait while a bulk load is running.
                If Not suspendFlag Then CalculateTotal()
            Finally
                skipCalculateTotal = False
            End Try
            Return row
        End Function

        ''' <summary>
        ''' Modifies existing row in operation table
        ''' </summary>
        ''' <param name="rowToModify">The row to modify</param>
        ''' <param name="opData">The operation data structure</param>
        ''' <remarks></remarks>
        Public Overrides Sub ModifyOperationRow(ByVal rowToModify As DataRow, ByVal opData As OperationData)
            Try
                Dim revisionData As RevisionOperationData = TryCast(opData, RevisionOperationData)
                skipCalculateTotal = True

                ' The row keeps its RowNumber, which is passed back to FillBaseDataInOperationRow
                ' so the linked GoodLots rows stay attached.
                FillBaseDataInOperationRow(rowToModify, opData, CInt(rowToModify("RowNumber")))
                If Not revisionData Is Nothing Then
                    rowToModify("IsSplitted") = revisionData.IsSplitted
                Else
                    rowToModify("IsSplitted") = False
                End If

                If IsLotsActive Then
                    rowToModify("LotName") = opData.Lot
                    rowToModify("LotID") = opData.LotID

                    ' Every GoodLots child of the row receives the same lot details.
                    Dim children As DataRow() = rowToModify.GetChildRows("GoodLots")
                    For Each childRow As DataRow In children
                        ' A Nothing or empty serial becomes an empty string on both the record and
                        ' the child row.
                        If opData.SerialNo = Nothing Then
                            opData.SerialNo = String.Empty
                            childRow("SerialNo") = String.Empty
                        Else
                            childRow("SerialNo") = opData.SerialNo
                        End If

                        ' Comparing a Date with Nothing tests for the default Date, the same value
                        ' as the Date.MinValue the split and load code use for a missing date.
                        ' Such dates are stored as DBNull.
                        If opData.EndDate = Nothing Then
                            childRow("EndDate") = DBNull.Value
                        Else
                            childRow("EndDate") = opData.EndDate
                        End If

                        If opData.ProductionDate = Nothing Then
                            childRow("ProductionDate") = DBNull.Value
                        Else
                            childRow("ProductionDate") = opData.ProductionDate
                        End If

                        If opData.Location = Nothing Then
                            opData.Location = String.Empty
                            childRow("Location") = String.Empty
                        Else
                            childRow("Location") = opData.Location
                        End If
                    Next
                End If

                ' Totals are recalculated once after all child rows are updated, unless a bulk
                ' load has suspended them.
                If Not suspendFlag Then CalculateTotal()
            Finally
                skipCalculateTotal = False
            End Try
        End Sub

        ''' <summary>
        ''' Gets the default lot text.
        ''' </summary>
        ''' <returns>Default lot string</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetDefaultLot() As String
            ' NA is also the fallback lot name in GetOperationData, GetDataForOperation and
            ' GetOperationRow.
            Return "NA"
        End Function

        ''' <summary>
        ''' Validates row lot field.
        ''' </summary>
        ''' <param name="rowIndex">Row index</param>
        ''' <returns>True - success; False - fail</returns>
        ''' <remarks></remarks>
        Protected Overrides Function ValidateLotField(ByVal rowIndex As Integer) As Boolean
            ' A blank or whitespace lot name is replaced with the default before the base check
            ' runs, so the base validation never sees an empty lot.
            If OperationTable.Rows(rowIndex)("LotName").ToString().Trim = String.Empty Then
                OperationTable.Rows(rowIndex)("LotName") = GetDefaultLot()
            End If

            Return MyBase.ValidateLotField(rowIndex)
        End Function

        ''' <summary>
        ''' Updates the store data
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub UpdateStore()
            ' Without lots, the base store update runs first and is followed by
            ' MakeCompleteRevision, which can write off goods missing from the count.
            If Not IsLotsActive Then
                MyBase.UpdateStore()
                MakeCompleteRevision()
                Exit Sub
            End If

            ' With lots, Edit also uses the base update. Only new, transformed or copied counts
            ' rewrite stock below.
            If m_operState = TOperationState.Edit Then
                MyBase.UpdateStore()
                Exit Sub
            End If

            Dim goodsToUpdate As New HashSet(Of Integer)

            Dim lotOrder As Object
            Dim row As DataRow
            Dim StoreQtty As Double
            Dim qtty As Double
            Dim lot As String
            Dim lotID As Integer
            Dim price As Double
            Dim iLotOrder As Integer
            Dim rowIndex As Integer = 0
            Dim progressArgs As New ProgressChangedEventArgs
            Dim itemType As GoodType
            Dim goodID As Integer

            ' First pass: for this object, every store row of each inventoriable good in the
            ' document is deleted, so the counted rows written next become the whole stock of
            ' those goods. For split goods the delete repeats once per row.
            For Each row In OperationTable.Rows
                ' Remove the store rows of the inventoriable goods in the operation
                itemType = CInt(row("GoodType"))
                goodID = CInt(row("GoodID"))


                If goodID <> 0 AndAlso Not IsNonInventoriableItem(itemType) Then
                    dbOperations.ExecuteNonQuery("DELETE FROM store WHERE ObjectID = ? AND GoodID = ?", ObjectID, goodID)
                End If
            Next

            ' Second pass: writes one store row per grid row, holding the counted Quantity at the
            ' row's PriceIn, lot name and lot ID.
            For Each row In OperationTable.Rows
                goodID = CInt(row("GoodID"))
                StoreQtty = CDbl(row("StoreQuantity"))
                qtty = CDbl(row("Quantity"))
                itemType = CInt(row("GoodType"))
                lot = CStr(row("LotName"))
                lotID = CInt(row("lotID"))
                If lotID = 0 Then lotID = 1
                price = CDbl(row("PriceIn"))

                If Not IsNonInventoriableItem(itemType) Then
                    ' LotOrder continues from the highest order left for the good. After the first
                    ' pass it starts at 1, so lots A and B of one good get orders 1 and 2.
                    lotOrder = dbOperations.ExecuteScalar("SELECT MAX(LotOrder) FROM store WHERE ObjectID = ? AND GoodID = ?", ObjectID, goodID)

                    If IsDBNull(lotOrder) Then
                        iLotOrder = 1
                    Else
                        iLotOrder = CInt(lotOrder) + 1
                    End If

                    ' A negative count stops the update. The failing row is recorded in
                    ' m_invalidData, and a ConcurrencyException is thrown carrying the good, the
                    ' lot, and the old and new quantities. Store rows deleted or inserted earlier
                    ' in this call are not restored here.
                    If qtty < 0 Then
                        m_invalidData.RowIndex = rowIndex
                        m_invalidData.ColumnName = "Quantity"
                        m_invalidData.Message = String.Format(Dictionary.GetResource("strInvalidQuantityException"), row("Name"))

                        Dim customEx As New Exception()
                        customEx.Data.Add("goodID", goodID)
                        customEx.Data.Add("lot", lot)
                        customEx.Data.Add("oldStoreQtty", StoreQtty)
                        customEx.Data.Add("newStoreQtty", qtty)
                        Throw New ConcurrencyException("Not enough quantity!", customEx)
                    End If

                    dbOperations.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID, LotOrder) VALUES (?, ?, ?, ?, ?, ?, ?)", _
                        ObjectID, goodID, qtty, price, lot, lotID, iLotOrder)
                End If
                ' rowIndex counts every grid row, including non-inventoriable ones, so it matches
                ' the row position recorded in m_invalidData.
                rowIndex += 1
            Next
        End Sub

        ''' <summary>
        ''' Made complete revision by put 0 in non exists goods rows
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MakeCompleteRevision()
            ' Runs only when the count is not being edited and complete revision is configured.
            ' Every good with stock at the object that is missing from the count is written off to
            ' zero.
            If m_operState <> TOperationState.Edit AndAlso Config.CompleteRevision Then
                Dim viewByGoodID As New DataView(OperationTable)
                Dim newGoodData As New OperationData
                Dim groupPriceOut As String
                ' Uses the same price group choice as UpdatePrices, with PriceOut2 as the
                ' fallback.
                Select Case m_priceGroupToUpdate
                    Case GoodPriceGroup.PriceOut1
                        groupPriceOut = "PriceOut1"
                    Case GoodPriceGroup.PriceOut2
                        groupPriceOut = "PriceOut2"
                    Case GoodPriceGroup.PriceOut3
                        groupPriceOut = "PriceOut3"
                    Case GoodPriceGroup.PriceOut4
                        groupPriceOut = "PriceOut4"
                    Case GoodPriceGroup.PriceOut5
                        groupPriceOut = "PriceOut5"
                    Case GoodPriceGroup.PriceOut6
                        groupPriceOut = "PriceOut6"
                    Case GoodPriceGroup.PriceOut7
                        groupPriceOut = "PriceOut7"
                    Case GoodPriceGroup.PriceOut8
                        groupPriceOut = "PriceOut8"
                    Case GoodPriceGroup.PriceOut9
                        groupPriceOut = "PriceOut9"
                    Case GoodPriceGroup.PriceOut10
                        groupPriceOut = "PriceOut10"
                    Case Else
                        groupPriceOut = "PriceOut2"
                End Select
                ' DataView.Find below requires the view to be sorted on GoodID.
                viewByGoodID.Sort = "GoodID"
                Dim goodsList As New Goods(dbOperations, dbReplication, m_config)
                ' The stock list is loaded for the document's object as of SelectedDate, so that
                ' field must be set before saving.
                goodsList.Load(ObjectID, SelectedDate, False)
                ' If the loaded list has no Quantity column, nothing is written off.
                If goodsList.NomenclatureDataSet.Tables(0).Columns.Contains("Quantity") Then
                    'we have non zero rows in table event we do not have minus 
                    For Each row As DataRow In goodsList.NomenclatureDataSet.Tables(0).Rows
                        If CDbl(row("Quantity")) = 0 Then
                            Continue For
                        End If
                        ' Goods already in the count are skipped. Because of the ID > 0 test,
                        ' goods with an ID of 0 or less are never skipped by this check.
                        If viewByGoodID.Find(CInt(row("ID"))) > -1 AndAlso CInt(row("ID")) > 0 Then
                            Continue For
                        End If
                        newGoodData.GoodID = CInt(row("ID"))
                        newGoodData.StoreQuantity = 0
                        ' The written-off amount is the negative of the stock, with StoreQuantity
                        ' 0. A good with 7 in stock gets a row of -7, and the store update below
                        ' brings it to 0.
                        newGoodData.Quantity = -(CDbl(row("Quantity")))
                        newGoodData.PriceIn = CDbl(row("PriceIn"))
                        newGoodData.PriceOut = CDbl(row(groupPriceOut))
                        ' VAT amounts are calculated only when VAT registration is on; otherwise
                        ' both are 0.
                        If Config.VATRegistration Then
                            newGoodData.VATIn = Me.CalculateVAT(CDbl(row("PriceIn")), CDbl(row("VATValue")))
                            newGoodData.VATOut = Me.CalculateVAT(CDbl(row(groupPriceOut)), CDbl(row("VATValue")))
                        Else
                            newGoodData.VATIn = 0
                            newGoodData.VATOut = 0
                        End If

                        newGoodData.Discount = 0
                        newGoodData.CurrencyID = 1
                        newGoodData.Lot = " "
                        ' The record uses the same no-lot pair as GetOperationData: a single-space
                        ' name and lot 1.
                        newGoodData.LotID = 1
                        newGoodData.Note = Me.GetPermanentNote()
                        ' InsertOperationData writes the record as a document row without adding a
                        ' grid row.
                        Me.InsertOperationData(newGoodData)
                        ' The good's store row at this object is reduced by its full quantity,
                        ' matching the -Quantity written above.
                        dbOperations.ExecuteNonQuery("UPDATE store SET Qtty = Qtty - ? WHERE GoodID=? AND ObjectID=?", CDbl(row("Quantity")), CInt(row("ID")), ObjectID)
                    Next
                End If
                Telbebex.Common.CommonModule.DataDispose(viewByGoodID)
            End If

        End Sub

        ''' <summary>
        ''' Clears current operation 
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ClearOperation()
            ' Resets the header and all working tables so a new count can begin. PartnerID is left
            ' as it is.
            ObjectID = 0
            OperatorID = 0
            m_objectName = String.Empty
            m_operatorName = String.Empty
            m_docNumber = 0
            DocNote = String.Empty
            OperationTable.Clear()
            UpdateTable.Clear()
            If IsLotsActive Then
                m_lotsTable.Clear()
                ' The lot tables, including the lot balances cached by FillGoodLots, are cleared
                ' only when lots are active.
                m_usedLotsInOperation.Clear()
            End If
            ' The row counter is reset before the empty row is added, so numbering starts over.
            ResetAutoIncrementColumn()
            AddEmptyRow()
            ' The operator and object are restored from lockedObjectID and the active user.
            FillOperatorAndLocation(lockedObjectID, Config.ActiveUserID)
            CalculateTotal()
            ' docSourceOperType 0 marks that the document no longer comes from a transformation.
            docSourceOperType = 0
        End Sub

        ''' <summary>
        ''' Gets the operation row by a given operationTable row
        ''' </summary>
        ''' <param name="rowToGet">operation table row to get</param>
        ''' <returns>created OperationData</returns>
        ''' <remarks></remarks>
        Public Overrides Function GetOperationRow(ByVal rowToGet As DataRow) As OperationData
            ' Rebuilds a RevisionOperationData from a grid row as it stands, without the Ratio
            ' conversion or difference that GetOperationData applies. LoadOperationFromDatabase
            ' passes this record to SplitByLots.
            Dim goodData As New RevisionOperationData

            goodData.IsSplitted = CBool(IIf(IsDBNull(rowToGet("IsSplitted")), False, rowToGet("IsSplitted")))
            goodData.GoodID = CInt(IIf(IsDBNull(rowToGet("GoodID")), 0, rowToGet("GoodID")))
            goodData.Code = Truncate(CStr(IIf(IsDBNull(rowToGet("Code")), String.Empty, rowToGet("Code"))), 255)
            goodData.Barcode1 = Truncate(CStr(IIf(IsDBNull(rowToGet("Barcode1")), String.Empty, rowToGet("Barcode1"))), 255)
            goodData.Catalog1 = Truncate(CStr(IIf(IsDBNull(rowToGet("Catalog1")), String.Empty, rowToGet("Catalog1"))), 255)
            goodData.Name = Truncate(CStr(IIf(IsDBNull(rowToGet("Name")), String.Empty, rowToGet("Name"))), 255)
            goodData.Measure = Truncate(CStr(IIf(IsDBNull(rowToGet("Measure")), String.Empty, rowToGet("Measure"))), 255)
            goodData.Ratio = CDbl(IIf(IsDBNull(rowToGet("Ratio")), 1, rowToGet("Ratio")))
            goodData.VATValue = CDbl(IIf(IsDBNull(rowToGet("VATValue")), 0, rowToGet("VATValue")))
            goodData.Currency = Truncate(CStr(IIf(IsDBNull(rowToGet("Currency")), String.Empty, rowToGet("Currency"))), 255)

            ' A null Quantity defaults to 1 and a null CurrencyRate to 0, whereas GetOperationData
            ' defaults the rate to 1.
            goodData.Quantity = CDbl(IIf(IsDBNull(rowToGet("Quantity")), 1, rowToGet("Quantity")))
            goodData.StoreQuantity = CDbl(IIf(IsDBNull(rowToGet("StoreQuantity")), 0, rowToGet("StoreQuantity")))
            goodData.PriceIn = CDbl(IIf(IsDBNull(rowToGet("PriceIn")), 0, rowToGet("PriceIn")))
            goodData.PriceOut = CDbl(IIf(IsDBNull(rowToGet("PriceOut")), 0, rowToGet("PriceOut")))
            goodData.Discount = CDbl(IIf(IsDBNull(rowToGet("Discount")), 0, rowToGet("Discount")))
            goodData.CurrencyID = CInt(IIf(IsDBNull(rowToGet("CurrencyID")), 1, rowToGet("CurrencyID")))
            goodData.CurrencyRate = CDbl(IIf(IsDBNull(rowToGet("CurrencyRate")), 0, rowToGet("CurrencyRate")))
            goodData.IsRecipe = CBool(IIf(IsDBNull(rowToGet("IsRecipe")), False, rowToGet("IsRecipe")))
            ' A null GoodType converts False to 0.
            goodData.GoodType = CInt(IIf(IsDBNull(rowToGet("GoodType")), False, rowToGet("GoodType")))
            goodData.Note = Truncate(CStr(IIf(IsDBNull(rowToGet("Note")), String.Empty, rowToGet("Note"))), 255)

            If IsLotsActive Then
                ' With lots, the row must already have a GoodLots child. The first child supplies
                ' serial, location and dates, and a row without one throws.
                Dim goodLotsRow As DataRow = rowToGet.GetChildRows("GoodLots")(0)

                goodData.LotID = CInt(IIf(IsDBNull(rowToGet("LotID")), 1, rowToGet("LotID")))
                If goodData.LotID = 0 Then goodData.LotID = 1

                goodData.Lot = Truncate(CStr(IIf(IsDBNull(rowToGet("LotName")), "NA", rowToGet("LotName"))), 255)
                goodData.SerialNo = Truncate(CStr(IIf(IsDBNull(goodLotsRow("SerialNo")), String.Empty, goodLotsRow("SerialNo"))), 255)
                goodData.Location = Truncate(CStr(IIf(IsDBNull(goodLotsRow("Location")), String.Empty, goodLotsRow("Location"))), 255)
                ' Values that are not valid dates, including DBNull, become Date.MinValue.
                If IsDate(goodLotsRow("EndDate")) Then
                    goodData.EndDate = CDate(goodLotsRow("EndDate"))
                Else
                    goodData.EndDate = Date.MinValue
                End If
                If IsDate(goodLotsRow("ProductionDate")) Then
                    goodData.ProductionDate = CDate(goodLotsRow("ProductionDate"))
                Else
                    goodData.ProductionDate = Date.MinValue
                End If
            End If

            Return goodData
        End Function

        ''' <summary>
        ''' Checks whether the operation is deleted (recording for this operation is missing)
        ''' </summary>
        ''' <returns> true, the operation is deleted; false - otherwise</returns>
        ''' <remarks></remarks>
        Public Overrides Function IsOperationDeleted() As Boolean
            Try
                ' A revision counts as deleted when the counted total equals the stock total, so
                ' that it would move no stock: rows 5/5 and 3/3 give 8 = 8 and True. An empty
                ' table yields DBNull sums, the conversion fails and the catch returns False.
                Dim quantitySum As Double = CDbl(OperationTable.Compute("SUM(Quantity)", ""))
                Dim storeQttySum As Double = CDbl(OperationTable.Compute("SUM(StoreQuantity)", ""))
                Return quantitySum = storeQttySum
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Gets the splitted state of a given row
        ''' </summary>
        ''' <param name="rowIndex">the index of the row</param>
        ''' <returns>True - the row is splitted, False - otherwise</returns>
        ''' <remarks></remarks>
        Public Function GetSplittedState(ByVal rowIndex As Integer) As Boolean
            ' An empty table returns False. Otherwise rowIndex must be a valid index.
            If OperationTable.Rows.Count > 0 Then
                Return CType(OperationTable.Rows(rowIndex).Item("IsSplitted"), Boolean)
            Else
                Return False
            End If
        End Function

#End Region


    End Class
End Namespace
