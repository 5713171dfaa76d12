' Builds the production document, where each product line becomes material rows with Sign -1 and a
' product row with Sign 1 in productionTable. The product row's PriceIn is the summed material
' cost divided by the produced quantity. Without lots, demand is checked against running store
' balances, and when auto production is allowed, a shortfall of a material that is itself a recipe
' is produced by a recursive call. With lots, PrepareMaterials first deducts what earlier lines
' already took, then each material's demand is split across its store lots in FIFO, LIFO or FEFO
' order. FillRawMaterials fills rawMaterialsTable for one line, and CalculateProductsPriceIn reads
' those amounts afterwards. The word "roundup" in Command switches on rounding of prices
' throughout.
Imports Telbebex.Common.CommonModule
Imports Telbebex.CommonDatabase
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Operations
    ''' <summary>
    ''' Production operation whose incoming side is Production and outgoing side is ProductionOut.
    ''' </summary>
    Public Class ProductionStandard
        Inherits ProductionBase
        ''' <summary>
        ''' Acct label for rows of a top-level product line; the shown code never changes it, so
        ''' those rows get Acct 1.
        ''' </summary>
        Private rootCounter As Integer = 1
        ''' <summary>
        ''' Acct label for rows written by a recursive FillProductionData call; it is set to
        ''' rootCounter + 1 just before recursing and decremented after.
        ''' </summary>
        Private recursiveCounter As Integer = 1

        ''' <summary>
        ''' Running call number for the non-lot FillProductionData; each call stamps its own value
        ''' on all its rows as InternalNo, which groups a product with its materials.
        ''' </summary>
        Private internalNo As Integer = 0

        ''' <summary>
        ''' The base class receives both databases and the configuration; only the operation type is
        ''' set here.
        ''' </summary>
        Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration)
            MyBase.New(dbApp, dbRepl, currentConfig)

            m_operType = TOperType.Production
        End Sub

        Protected Overloads Overrides ReadOnly Property OperTypeIn() As TOperType
            Get
                Return TOperType.Production
            End Get
        End Property

        Protected Overrides ReadOnly Property OperTypeOut() As TOperType
            Get
                Return TOperType.ProductionOut
            End Get
        End Property

        Private m_skipRecursion As Boolean
        ''' <summary>
        ''' When True, the non-lot FillProductionData never recurses into sub-recipes, even if auto
        ''' production is allowed and stock is short.
        ''' </summary>
        Public Property SkipRecursion() As Boolean
            Get
                Return m_skipRecursion
            End Get
            Set(ByVal value As Boolean)
                m_skipRecursion = value
            End Set
        End Property

        ''' <summary>
        ''' Remaining store quantity per material GoodID, kept across the FillProductionData calls and
        ''' recursion of one PrepareOperation. It is created anew there and seeded from the database
        ''' the first time a material is met.
        ''' </summary>
        Dim storeQttyByMaterials As Generic.Dictionary(Of Integer, Double)

#Region "FillProductionData"
        'Fills in the production data for the product (Goods without Lots)
        Private Sub FillProductionData(ByVal goodID As Integer, ByVal productName As String, ByVal operationQtty As Double, _
                                      ByVal storeQtty As Double, ByVal goodType As GoodType, ByVal priceOut As Double, _
                                      ByVal note As String, ByVal rowIndex As Integer, _
                                      Optional ByVal invokeFromRecursion As Boolean = False)
            ' The value is copied to a local because a recursive call below increments the field
            ' again; the local keeps this call's rows under one number.
            internalNo += 1
            Dim currentInternalNo As Integer = internalNo

            Dim sqlCommand As String
            Dim dtMaterials As DataTable
            Dim isRecipe As Boolean
            Dim newRow As DataRow

            Dim materialQuantity, currentOperationsQtty As Double
            Dim priceInIsRecipe As Double
            Dim materialGoodID As Integer
            Dim materialIsRecipe As Boolean
            Dim materialName As String
            Dim materialStoreQtty, materialPriceIn As Double
            Dim materialGoodType As GoodType

            ' Fallback for a call made before PrepareOperation has created the dictionary.
            If storeQttyByMaterials Is Nothing Then storeQttyByMaterials = New Generic.Dictionary(Of Integer, Double)

            Dim labelAcct As Integer
            ' Top-level rows get rootCounter (1), and rows from a recursion get recursiveCounter
            ' (rootCounter + 1 = 2), so sub-recipe rows can be told apart by Acct.
            If invokeFromRecursion = True Then
                labelAcct = recursiveCounter
            Else
                labelAcct = rootCounter
            End If

            ' The recipe is the set of RecipeIn (material) rows under the newest RecipeOut (product)
            ' Acct for the good, as Recipe.Save writes them. Quantity is already scaled, e.g. 0.25 per unit × 8 = 2. StoreQtty is NULL
            ' when the object has no store row and is read as 0.
            sqlCommand = " SELECT o.GoodID AS GoodID, (o.Qtty * " & operationQtty.ToString(Globalization.CultureInfo.InvariantCulture) & ") AS Quantity, g.Name AS GoodName," & vbNewLine & _
                " g.PriceIn AS PriceIn, g.PriceOut2 AS PriceOut, g.IsRecipe AS IsRecipe, " & _
                "(SELECT Qtty FROM store WHERE GoodID = o.GoodID AND ObjectID = " & ObjectID & ") AS StoreQtty, g.Type AS GoodType" & vbNewLine & _
                " FROM operations o, goods g" & vbNewLine & _
                " WHERE o.GoodID = g.ID AND o.OperType= " & CInt(TOperType.RecipeIn) & " AND o.Acct = " & _
                "(SELECT MAX(Acct) FROM operations WHERE OperType = " & CInt(TOperType.RecipeOut) & " AND GoodID = " & goodID & ")"
            ' Returns one row per recipe material, or no rows when the good has no recipe, in
            ' which case only the product row is written, with PriceIn 0 / operationQtty.
            dtMaterials = dbOperations.ExecuteDataset(sqlCommand).Tables(0)
            For Each dr As DataRow In dtMaterials.Rows ' filling in data from the recipe's materials

                materialGoodID = dr("GoodID")
                ' Null database values become False, 0, 0 and, below, an empty name and price 0,
                ' so the rest of the loop works on plain values.
                materialIsRecipe = IIf(IsDBNull(dr("IsRecipe")) = True, False, dr("IsRecipe"))  '' fill information whether the material is a product
                materialQuantity = IIf(IsDBNull(dr("Quantity")) = True, 0, dr("Quantity"))
                materialGoodType = IIf(IsDBNull(dr("GoodType")) = True, 0, dr("GoodType"))

                ' The first time a material is met in this preparation, its database balance is
                ' taken; after that, the balance already reduced by earlier lines and recursions
                ' is used, so two products sharing a material do not both count the same stock.
                If storeQttyByMaterials.ContainsKey(materialGoodID) Then
                    materialStoreQtty = storeQttyByMaterials(materialGoodID)
                Else
                    materialStoreQtty = IIf(IsDBNull(dr("StoreQtty")) = True, 0, dr("StoreQtty"))
                    storeQttyByMaterials.Add(materialGoodID, materialStoreQtty)
                End If
                ' With "roundup", the material price is rounded to priceDecimalPlaces before it is
                ' stored or used for cost.
                If Command.ToLowerInvariant.Contains("roundup") Then
                    materialPriceIn = MIRound(IIf(IsDBNull(dr("PriceIn")) = True, 0, dr("PriceIn")), priceDecimalPlaces)
                Else
                    materialPriceIn = IIf(IsDBNull(dr("PriceIn")) = True, 0, dr("PriceIn"))
                End If
                materialName = IIf(IsDBNull(dr("GoodName")) = True, "", dr("GoodName"))

                newRow = productionTable.NewRow

                ' Rows made by a recursion inherit the parent material's note; top-level rows look
                ' up the note entered for this material on this product line.
                If invokeFromRecursion = True Then 'in case of recursion
                    newRow("Note") = note
                Else
                    ' The filter uses the RowNumber of the operation line at rowIndex, which is
                    ' why PrepareOperation keeps rowIndex equal to the line's position in
                    ' OperationTable.
                    RawMaterialsNotesData.RowFilter = "GoodID = " & materialGoodID & " AND ProductRowNumber = " & OperationTable.Rows(rowIndex)("RowNumber").ToString
                    If RawMaterialsNotesData.Count > 0 Then
                        newRow("Note") = RawMaterialsNotesData(0)("Note")
                    End If
                End If

                ' Auto production applies only when the mode is above Deny, lots are off, and the
                ' scaled demand exceeds the remaining balance; for example, demand 5 against a
                ' balance of 3 qualifies.
                If Config.AutoProduceMode > AutoProduceMode.Deny AndAlso Not IsLotsActive AndAlso materialQuantity > materialStoreQtty Then

                    ' Only a material that is itself a recipe can be produced; a plain material
                    ' that is short is still written with its full demand.
                    If materialIsRecipe AndAlso Not m_skipRecursion Then
                        ' The recursive call reads this value as its Acct label.
                        recursiveCounter = rootCounter + 1
                        ' Produces only the shortfall, for example 5 - 3 = 2. The recursive call
                        ' writes its own material rows and a Sign 1 row for this material into
                        ' productionTable before this material row is added, so sub-production
                        ' rows come earlier in the table.
                        Me.FillProductionData(materialGoodID, materialName, materialQuantity - materialStoreQtty, _
                                         storeQtty, materialGoodType, priceOut, newRow("Note").ToString, rowIndex, True)
                        ' The produced amount is added to the balance so the subtraction below
                        ' consumes it: 3 + 2 = 5, then 5 - 5 = 0.
                        storeQttyByMaterials(materialGoodID) += materialQuantity - materialStoreQtty ' there's nothing in the store
                        isRecipe = True
                        recursiveCounter -= 1
                    End If
                End If
                newRow("Acct") = labelAcct
                newRow("InternalNo") = currentInternalNo
                newRow("GoodID") = materialGoodID
                newRow("Name") = materialName
                newRow("Quantity") = materialQuantity
                newRow("StoreQtty") = materialStoreQtty
                newRow("GoodType") = materialGoodType
                ' Sign -1 marks a consumed material, and Sign 1 marks the produced good.
                newRow("Sign") = -1
                newRow("ProductRowIndex") = rowIndex
                newRow("PriceOut") = CDbl(IIf(IsDBNull(dr("PriceOut")) = True, 0, dr("PriceOut")))
                ' Every material row lowers the shared balance by its full demand, and the balance
                ' can go negative when stock is short and nothing was produced.
                storeQttyByMaterials(materialGoodID) -= materialQuantity

                ' isRecipe is True only when a recursion ran for this material in this iteration,
                ' so its price comes from the produced row rather than from goods.PriceIn.
                If isRecipe Then
                    newRow("IsRecipe") = True

                    Dim dvMaterialsIsRecipe As DataView

                    dvMaterialsIsRecipe = New DataView(productionTable)
                    ' Matches the first IsRecipe row with this GoodID in table order, which is
                    ' normally the Sign 1 row just written by the recursion, whose PriceIn is the
                    ' sub-recipe's computed unit cost.
                    dvMaterialsIsRecipe.RowFilter = "GoodID = " & materialGoodID & " AND IsRecipe = TRUE"
                    If dvMaterialsIsRecipe.Count > 0 Then
                        priceInIsRecipe = dvMaterialsIsRecipe(0)("PriceIn")
                    Else
                        priceInIsRecipe = materialPriceIn
                    End If
                    newRow("PriceIn") = priceInIsRecipe
                    dvMaterialsIsRecipe.Dispose()
                Else
                    newRow("IsRecipe") = False
                    newRow("PriceIn") = materialPriceIn
                End If
                ' Despite its name, currentOperationsQtty sums cost, not quantity: for example, 2
                ' units at 1.5 plus 4 at 0.25 gives 4.
                If isRecipe Then
                    If Command.ToLowerInvariant.Contains("roundup") Then
                        currentOperationsQtty += materialQuantity * MIRound(priceInIsRecipe, priceDecimalPlaces)
                    Else
                        currentOperationsQtty += materialQuantity * priceInIsRecipe
                    End If
                Else
                    If Command.ToLowerInvariant.Contains("roundup") Then
                        currentOperationsQtty += materialQuantity * MIRound(materialPriceIn, priceDecimalPlaces)
                    Else
                        currentOperationsQtty += materialQuantity * materialPriceIn
                    End If
                End If
                ' The material row is added only after any recursion, so the sub-product's rows
                ' come before the row that consumes it.
                productionTable.Rows.Add(newRow)
                ' isRecipe is declared outside the loop, so it must be cleared for the next
                ' material.
                isRecipe = False
            Next
            'Filling production data
            newRow = productionTable.NewRow()
            ' The product row closes this call's group with the same Acct and InternalNo as its
            ' materials.
            newRow("Acct") = labelAcct
            newRow("InternalNo") = currentInternalNo
            newRow("GoodID") = goodID
            newRow("Name") = productName
            newRow("Quantity") = operationQtty
            newRow("StoreQtty") = storeQtty
            newRow("GoodType") = goodType
            If Command.ToLowerInvariant.Contains("roundup") Then
                ' Unit cost is total cost over produced quantity, for example 4 / 8 = 0.5; with
                ' "roundup" it is rounded up with MIRoundUp.
                newRow("PriceIn") = MIRoundUp(currentOperationsQtty / operationQtty, priceDecimalPlaces)
            Else
                newRow("PriceIn") = currentOperationsQtty / operationQtty
            End If
            newRow("PriceOut") = priceOut
            newRow("Sign") = 1
            newRow("ProductRowIndex") = rowIndex
            newRow("IsRecipe") = True 'Production is treated as a recipe in case that meanwhile goods has become recipes
            newRow("Note") = note
            productionTable.Rows.Add(newRow)
        End Sub

#End Region


        ''Fills in the production data for the product (Goods with Lots)
        Private Sub FillProductionData(ByVal goodID As Integer, ByVal productName As String, ByVal operationQtty As Double, _
                                       ByVal storeQtty As Double, ByVal goodType As GoodType, ByVal priceOut As Double, _
                                       ByVal goodLotName As String, ByVal goodLotID As Integer, ByVal note As String, _
                                       ByVal rowIndex As Integer)
            ' Sums quantity × lot price over the material rows written below, giving the total
            ' cost of the product.
            Dim currentOperationsQtty As Double
            Dim sqlCommand As String
            Dim dtMaterialsInLots As DataTable
            Dim newRow As DataRow
            Dim sortString As String
            ' Keyed by material GoodID, and holds that material's unallocated demand and whether
            ' later lots of it are skipped.
            Dim hTableRemainings As New Hashtable
            Dim materialData As THelperUpdateProduction

            Dim materialsByLots = lotWorkType
            ' The lot order decides which lots are drawn first: LIFO takes the highest LotOrder
            ' first, FEFO takes the earliest end date first, and any other method takes the lowest
            ' LotOrder first.
            Select Case materialsByLots
                Case Setup.Configuration.TWorkMethod.LotsLIFO
                    sortString = " ORDER BY RawMaterialsByObjects.OperationID, store.LotOrder DESC"
                Case Setup.Configuration.TWorkMethod.LotsFEFO
                    ' Lots with no end date are given a fixed late date, so they sort after dated
                    ' lots.
                    sortString = " ORDER BY RawMaterialsByObjects.OperationID, ISNULL(lots.EndDate,'2050-01-01'), lots.EndDate ASC"
                Case Else
                    sortString = " ORDER BY RawMaterialsByObjects.OperationID, store.LotOrder ASC"
            End Select
            ' One row per pair of recipe material and store lot at this object. The left joins
            ' keep a material with no store row, with StoreQtty 0, PriceIn 0, LotName 'NA' and
            ' LotID 1.
            sqlCommand = " SELECT RawMaterialsByObjects.GoodID AS GoodID, RawMaterialsByObjects.GoodName," & vbNewLine & _
                " RawMaterialsByObjects.IsRecipe AS IsRecipe, RawMaterialsByObjects.Qtty * (" & operationQtty.ToString(Globalization.CultureInfo.InvariantCulture) & ") AS OperationQtty," & vbNewLine & _
                " ISNULL(store.Qtty, 0) AS StoreQtty, RawMaterialsByObjects.Type AS GoodType, ISNULL(store.Price, 0) AS PriceIn," & vbNewLine & _
                " ISNULL(store.ID,0) AS StoreID, ISNULL(store.Lot,'NA') AS LotName, ISNULL(store.LotID,1) AS LotID," & vbNewLine & _
                " RawMaterialsByObjects.PriceOut" & vbNewLine & _
                " FROM (((SELECT operations.ID AS OperationID, objects.ID AS ObjectID, operations.GoodID AS GoodID, " & vbNewLine & _
                " goods.Name AS GoodName, goods.IsRecipe, goods.PriceOut2 AS PriceOut, goods.Type AS Type, operations.OperType AS OperType," & vbNewLine & _
                " operations.Acct AS Acct, operations.Qtty AS Qtty" & vbNewLine & _
                " FROM objects, operations, goods WHERE goods.ID = operations.GoodID) RawMaterialsByObjects" & vbNewLine & _
                " LEFT JOIN store ON (RawMaterialsByObjects.ObjectID = store.ObjectID AND RawMaterialsByObjects.GoodID = store.GoodID))" & vbNewLine & _
                " LEFT JOIN lots ON store.LotID = lots.ID)" & vbNewLine & _
                " WHERE RawMaterialsByObjects.OperType = " & CInt(TOperType.RecipeIn) & " AND RawMaterialsByObjects.Acct = " & vbNewLine & _
                " (SELECT Acct FROM operations WHERE OperType = " & CInt(TOperType.RecipeOut) & " AND GoodID = " & goodID & ") AND" & vbNewLine & _
                " RawMaterialsByObjects.ObjectID = " & ObjectID & sortString
            dtMaterialsInLots = dbOperations.ExecuteDataset(sqlCommand).Tables(0)

            ' Lowers StoreQtty by what earlier rows of productionTable already take from the same
            ' lots, and moves emptied lots to the end.
            PrepareMaterials(dtMaterialsInLots)

            For Each dr As DataRow In dtMaterialsInLots.Rows
                Dim currentMaterialID As Integer = dr("GoodID")
                Dim isRecipe As Boolean = dr("IsRecipe")
                Dim currentQuantity As Double = dr("OperationQtty")
                Dim totalStoreQtty As Double = CDbl(dtMaterialsInLots.Compute("SUM(StoreQtty)", "GoodID=" & currentMaterialID))
                Dim currentStoreQtty As Double = dr("StoreQtty")
                Dim currentPriceIn As Double = dr("PriceIn")

                Dim currentPriceOut As Double = IIf(IsDBNull(dr("PriceOut")) = True, 0, dr("PriceOut"))

                Dim currentMaterialName As String = dr("GoodName")
                Dim currentLotName As String = dr("LotName")
                Dim currentLotID As Integer = dr("LotID")
                Dim currentGoodType As GoodType = dr("GoodType")
                ' The demand in OperationQtty is the same on every lot row of a material, so it is
                ' used only when the material is first met; later rows continue from the stored
                ' remainder.
                Dim foundMaterialID As Boolean = hTableRemainings.Contains(currentMaterialID)

                ' These fields are reset because materialData is reused across iterations; the lot
                ' path never sets them.
                materialData.ProductID = 0
                materialData.MaterialName = String.Empty
                If foundMaterialID = False Then
                    materialData.RemainingQtty = currentQuantity
                    materialData.skipRemaining = False
                    materialData.GoodType = currentGoodType
                Else
                    materialData = hTableRemainings(currentMaterialID)
                End If

                ' Once a lot has covered the remainder, all further lots of the material are
                ' ignored.
                If Not materialData.skipRemaining Then

                    newRow = productionTable.NewRow
                    newRow("Acct") = rootCounter
                    newRow("GoodID") = currentMaterialID
                    newRow("Name") = currentMaterialName

                    newRow("StoreQtty") = currentStoreQtty
                    newRow("GoodType") = currentGoodType
                    newRow("Sign") = -1
                    newRow("ProductRowIndex") = rowIndex
                    ' Lot rows use the line index as InternalNo, not the internalNo counter.
                    newRow("InternalNo") = rowIndex
                    newRow("LotName") = currentLotName
                    newRow("LotID") = currentLotID
                    newRow("PriceOut") = currentPriceOut ' newly added for the Excel report Codes

                    ' A lot smaller than the remainder is used up completely. Otherwise the row
                    ' takes the whole remainder, including when the lot holds 0, which is why
                    ' PrepareMaterials puts empty lots last. Demand 10 over lots 4 and 3 gives
                    ' rows of 4 and 3, with 3 left over.
                    If materialData.RemainingQtty > currentStoreQtty AndAlso currentStoreQtty <> 0 Then
                        newRow("Quantity") = currentStoreQtty
                        materialData.RemainingQtty -= currentStoreQtty
                        materialData.skipRemaining = False
                    Else
                        newRow("Quantity") = materialData.RemainingQtty
                        materialData.RemainingQtty = 0
                        materialData.skipRemaining = True
                    End If
                    ' The entry is written back after every change, so the next lot row of this
                    ' material sees the new remainder.
                    If foundMaterialID = False Then
                        hTableRemainings.Add(currentMaterialID, materialData)
                    Else
                        hTableRemainings(currentMaterialID) = materialData
                    End If

                    newRow("IsRecipe") = False
                    newRow("PriceIn") = currentPriceIn

                    ' Notes are kept per material, product line, lot ID and lot name; a single
                    ' quote is doubled so it stays inside the filter's string literal.
                    RawMaterialsNotesData.RowFilter = "GoodID = " & currentMaterialID & " AND ProductRowNumber = " & OperationTable.Rows(rowIndex)("RowNumber").ToString _
                                                      & " AND LotID = " & currentLotID & " AND LotName = '" & currentLotName.Replace("'", "''") & "'"
                    If RawMaterialsNotesData.Count > 0 Then
                        newRow("Note") = RawMaterialsNotesData(0)("Note")
                    End If
                    ' Each lot is costed at its own store price, so one material can enter the
                    ' cost at several prices.
                    currentOperationsQtty += CDbl(newRow("Quantity")) * currentPriceIn
                    productionTable.Rows.Add(newRow)
                End If

            Next

            ' Demand left after the last lot is added to this product's first Sign -1 row with that
            ' GoodID in productionTable. For example, lots 4 and 3 for demand 10 become 7 and 3. This
            ' happens after the cost was summed at 304, so the extra quantity is not priced into
            ' the product.
            For Each h As DictionaryEntry In hTableRemainings
                ' Only materials whose lots all ran out before the demand was met still have a
                ' positive remainder.
                Dim hashvalue As THelperUpdateProduction = h.Value      '' value of the hash table
                If hashvalue.RemainingQtty > 0 Then

                    For Each mRow As DataRow In productionTable.Rows
                        ' material row
                        If CInt(mRow("GoodID")) = CInt(h.Key) And CInt(mRow("Sign")) = -1 And CInt(mRow("ProductRowIndex")) = rowIndex Then 'if the material was already put in the table.
                            mRow("Quantity") = CDbl(mRow("Quantity")) + hashvalue.RemainingQtty ' add optional input
                            Exit For
                        End If
                    Next

                End If

            Next

            'Filling production data
            newRow = productionTable.NewRow()
            ' The product row carries the product's own lot from the operation line, while its
            ' material rows carry the lots they draw from.
            newRow("Acct") = rootCounter
            newRow("GoodID") = goodID
            newRow("Name") = productName
            newRow("Quantity") = operationQtty
            newRow("StoreQtty") = storeQtty
            newRow("GoodType") = goodType
            If Command.ToLowerInvariant.Contains("roundup") Then
                ' Unit cost is total lot cost over produced quantity; with "roundup" it is rounded
                ' with MIRound, not MIRoundUp as in the non-lot path.
                newRow("PriceIn") = MIRound(currentOperationsQtty / operationQtty, priceDecimalPlaces)
            Else
                newRow("PriceIn") = currentOperationsQtty / operationQtty
            End If
            newRow("PriceOut") = priceOut
            newRow("LotName") = goodLotName
            newRow("LotID") = goodLotID
            newRow("Sign") = 1
            newRow("ProductRowIndex") = rowIndex
            newRow("InternalNo") = rowIndex
            newRow("IsRecipe") = True 'Production is treated as a recipe in case that meanwhile goods has become lots
            newRow("Note") = note
            productionTable.Rows.Add(newRow)
        End Sub

        ''Sorts the materials of the operation Lots
        Private Sub PrepareMaterials(ByVal dtMaterials As DataTable)
            Dim filter As String
            Dim i As Integer
            Dim materialToProduce As Double

            ' The column marks lot rows whose stock was reduced here; its default 0 leaves the
            ' rest unmarked.
            Dim columnProcessed As New DataColumn("IsProcessed", GetType(Integer))
            columnProcessed.DefaultValue = 0
            dtMaterials.Columns.Add(columnProcessed)

            ' productionTable holds the rows of the lines already prepared in this
            ' PrepareOperation, and their quantities must come out of the lot stock this line
            ' sees.
            For Each drMain As DataRow In productionTable.Rows
                ' The filter matches lot rows by GoodID, lot name, lot ID and price; the price is
                ' written with the invariant culture so the expression parses it as a number.
                filter = "GoodID=" & CStr(drMain("GoodID")) & " AND LotName='" & CStr(drMain("LotName")).Replace("'", "''") & _
                         "' AND PriceIn=" & CDbl(drMain("PriceIn")).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND LotID=" & CStr(drMain("LotID")) & " AND IsRecipe=False"
                i = 0
                materialToProduce = 0
                dtMaterials.DefaultView.RowFilter = filter

                ' The loop walks the matching lot rows in view order. Changing StoreQtty or
                ' IsProcessed does not alter the filter, so the view keeps the same rows while i
                ' advances.
                Do While (dtMaterials.DefaultView.Count > 0 AndAlso (i < dtMaterials.DefaultView.Count))
                    ' A lot row holding at least the earlier row's quantity loses that whole
                    ' quantity, and this branch is checked before any pending shortfall.
                    If CDbl(dtMaterials.DefaultView.Item(i)("StoreQtty")) >= CDbl(drMain("Quantity")) Then
                        dtMaterials.DefaultView.Item(i)("StoreQtty") = CDbl(dtMaterials.DefaultView.Item(i)("StoreQtty")) - CDbl(drMain("Quantity"))
                        dtMaterials.DefaultView.Item(i)("IsProcessed") = True
                        i += 1
                    ElseIf materialToProduce > 0 Then

                        ' The lot absorbs the remaining shortfall, or is emptied with the
                        ' shortfall reduced by what it held.
                        If CDbl(dtMaterials.DefaultView.Item(i)("StoreQtty")) >= materialToProduce Then
                            dtMaterials.DefaultView.Item(i)("StoreQtty") = CDbl(dtMaterials.DefaultView.Item(i)("StoreQtty")) - materialToProduce
                            dtMaterials.DefaultView.Item(i)("IsProcessed") = True
                            i += 1
                        Else
                            materialToProduce -= CDbl(dtMaterials.DefaultView.Item(i)("StoreQtty"))
                            dtMaterials.DefaultView.Item(i)("StoreQtty") = 0

                            dtMaterials.DefaultView.Item(i)("IsProcessed") = True
                            i += 1
                        End If

                    Else
                        ' First lot too small: it is emptied, and the part it could not cover
                        ' becomes the shortfall for the next matching lot, for example 5 - 3 = 2.
                        materialToProduce = CDbl(drMain("Quantity")) - CDbl(dtMaterials.DefaultView.Item(i)("StoreQtty"))
                        dtMaterials.DefaultView.Item(i)("StoreQtty") = 0
                        dtMaterials.DefaultView.Item(i)("IsProcessed") = True
                        i += 1
                    End If
                Loop
            Next

            ' Emptied, processed, non-recipe rows are moved to the end, so the allocation loop
            ' meets lots with stock first and an empty lot only absorbs what is left.
            For k As Integer = 0 To dtMaterials.Rows.Count - 1
                ' IsRecipe is compared as a number, so False reads as 0.
                If CDbl(dtMaterials.Rows(k)("StoreQtty")) = 0 And CBool(dtMaterials.Rows(k)("IsProcessed")) And CDbl(dtMaterials.Rows(k)("IsRecipe")) = 0 Then
                    dtMaterials.Rows(k)("IsProcessed") = False
                    ' The copy takes the values of the first ten columns and is appended; the
                    ' remaining columns take their defaults, so the copy has IsProcessed 0 and is
                    ' never moved again.
                    dtMaterials.Rows.Add(dtMaterials.Rows(k)(0), dtMaterials.Rows(k)(1), dtMaterials.Rows(k)(2), dtMaterials.Rows(k)(3), dtMaterials.Rows(k)(4), dtMaterials.Rows(k)(5), dtMaterials.Rows(k)(6), dtMaterials.Rows(k)(7), dtMaterials.Rows(k)(8), dtMaterials.Rows(k)(9))
                    dtMaterials.Rows.RemoveAt(k)
                    ' RemoveAt shifts the next row into position k, so k is stepped back to
                    ' examine it. The loop bound was fixed at the start and the row count does not
                    ' change, so the loop ends.
                    k -= 1
                End If
            Next
            ' Commits the added and removed rows, so the table holds only unchanged rows when the
            ' caller iterates it.
            dtMaterials.AcceptChanges()

        End Sub

        ''Prepares the production table
        Protected Overrides Sub PrepareOperation()
            ' The table is rebuilt from scratch on every preparation.
            productionTable.Clear()
            ' Reset so each preparation reads the store balances again.
            storeQttyByMaterials = New Generic.Dictionary(Of Integer, Double)

            Dim goodID As Integer
            Dim currentQtty As Double
            Dim storeQtty As Double
            Dim priceOut As Double
            Dim rowIndex As Integer
            Dim goodName As String
            Dim goodNote As String
            Dim goodType As GoodType

            ' Lines are handled in table order. The stock balances and the productionTable rows
            ' left by earlier lines reduce what later lines can draw.
            For Each dr As DataRow In OperationTable.Rows
                ' Lines without a good (GoodID 0 or below) are skipped, but rowIndex still
                ' advances below.
                If CInt(dr("GoodID")) > 0 Then
                    goodID = CInt(dr("GoodID"))
                    currentQtty = CDbl(dr("Quantity"))
                    storeQtty = CDbl(dr("StoreQuantity"))
                    goodName = dr("Name")
                    priceOut = CDbl(dr("PriceOut"))
                    goodNote = If(IsDBNull(dr("Note")) = True, "", CStr(dr("Note")))
                    goodType = CType(dr("GoodType"), GoodType)

                    If IsLotsActive Then
                        Dim lotName As String = dr("LotName")
                        ' The lot chosen for the product line is written back to the line when it
                        ' differs, so the operation line and the product row agree.
                        Dim lotID As Integer = GetOperationLots(dr)
                        If lotID <> CInt(dr("LotID")) Then
                            dr("LotID") = lotID
                        End If
                        FillProductionData(goodID, goodName, currentQtty, storeQtty, goodType, priceOut, lotName, lotID, goodNote, rowIndex)
                    Else
                        FillProductionData(goodID, goodName, currentQtty, storeQtty, goodType, priceOut, goodNote, rowIndex)
                    End If
                End If
                ' rowIndex counts every line, including skipped ones, so it is always the line's
                ' position in OperationTable.
                rowIndex += 1
            Next
        End Sub

        ''' <summary>
        ''' Toolbar caption text taken from the resource dictionary.
        ''' </summary>
        Public Overrides Function GetCaptionText() As String
            Return Dictionary.GetResource("strProductionToolbar")
        End Function

        ''' <summary>
        ''' Icon loaded from the resource manager by name.
        ''' </summary>
        Public Overrides Function GetOperationIcon() As System.Drawing.Icon
            Return CType(RM.GetObject("IconProduction", System.Globalization.CultureInfo.InvariantCulture), Global.System.Drawing.Icon)
        End Function

        ''' <summary>
        ''' Rebuilds rawMaterialsTable for the product at rowIndex only; ProductRowNumber keys the
        ''' material notes, and notes that are missing are created here.
        ''' </summary>
        Public Overloads Sub FillRawMaterials(ByVal rowIndex As Integer, ByVal ProductRowNumber As Integer)
            rawMaterialsTable.Clear()

            Dim rowProduct As DataRow = OperationTable.Rows(rowIndex)
            Dim sqlCommand As String
            Dim dtRecipeMaterials As IDataReader
            Dim materialQuantity As Double
            Dim goodId As Integer
            Dim quantity As Double
            Dim values() As Object
            Dim newRow As DataRow

            ' Quantity × Ratio is the amount the recipe is scaled by, for example 4 × 2 = 8.
            Dim ratio As Double = rowProduct("Ratio")

            goodId = rowProduct("GoodID")
            quantity = CDbl(rowProduct("Quantity")) * ratio

            Dim materialGoodType As GoodType
            Dim materialTotalQtty As Double
            Dim materialStoreQtty As Double
            Dim materialPriceIn As Double

            If Not IsLotsActive Then

                ' The inner join with store drops recipe materials that have no store row at this
                ' object, and Qtty is the per-unit recipe quantity, scaled in the loop below.
                sqlCommand = "SELECT o.GoodID AS GoodID, g.Name AS GoodName, o.Qtty AS Qtty, g.PriceIn AS Price, s.Qtty AS StoreQtty, g.Type AS GoodType" & _
                             " FROM operations o, goods g, store s" & _
                             " WHERE o.GoodID = g.ID AND o.OperType = ? AND s.GoodID = o.GoodID AND s.ObjectID = ?" & _
                             " AND o.Acct = (SELECT Acct FROM operations WHERE OperType = " & CInt(TOperType.RecipeOut) & " AND GoodID = " & goodId & ") "
                ' Values for the two ? placeholders, in order: the material operation type and the
                ' object.
                values = New Object() {CInt(TOperType.RecipeIn), ObjectID}
                dtRecipeMaterials = dbOperations.ExecuteReader(sqlCommand, values)
                While dtRecipeMaterials.Read
                    materialQuantity = IIf(IsDBNull(dtRecipeMaterials!Qtty) = True, 0, dtRecipeMaterials!Qtty)
                    materialStoreQtty = IIf(IsDBNull(dtRecipeMaterials!StoreQtty) = True, 0, dtRecipeMaterials!StoreQtty)
                    If Command.ToLowerInvariant.Contains("roundup") Then
                        ' This path rounds with Config.DecimalPlacesPrice rather than
                        ' priceDecimalPlaces.
                        materialPriceIn = MIRound(IIf(IsDBNull(dtRecipeMaterials!Price) = True, 0, dtRecipeMaterials!Price), Config.DecimalPlacesPrice)
                    Else
                        materialPriceIn = IIf(IsDBNull(dtRecipeMaterials!Price) = True, 0, dtRecipeMaterials!Price)
                    End If
                    materialGoodType = IIf(IsDBNull(dtRecipeMaterials!GoodType) = True, 0, dtRecipeMaterials!GoodType)
                    ' Per-unit quantity times the scaled product quantity, for example 0.25 × 8 =
                    ' 2.
                    materialTotalQtty = materialQuantity * quantity
                    newRow = rawMaterialsTable.NewRow
                    newRow("ProductID") = goodId
                    newRow("MaterialName") = IIf(IsDBNull(dtRecipeMaterials!GoodName) = True, "", dtRecipeMaterials!GoodName)
                    newRow("Quantity") = materialTotalQtty
                    newRow("UnitPrice") = materialPriceIn
                    newRow("GoodType") = materialGoodType
                    ' True when the store holds at least the total demand, for example 2 <= 5.
                    newRow("IsEnoughQtty") = materialTotalQtty <= materialStoreQtty ' whether there is enough quantity in the store


                    ' Line amount rounded to 2 places, for example 2 × 1.5 = 3.00.
                    ' CalculateProductsPriceIn later sums these amounts.
                    newRow("Amount") = MIRound(materialTotalQtty * materialPriceIn, 2)
                    newRow("GoodID") = IIf(IsDBNull(dtRecipeMaterials!GoodID) = True, 0, dtRecipeMaterials!GoodID)


                    ' Notes are matched by material and product line.
                    RawMaterialsNotesData.RowFilter = "GoodID = " & dtRecipeMaterials!GoodID.ToString & " AND ProductRowNumber = " & ProductRowNumber

                    If RawMaterialsNotesData.Count > 0 Then
                        newRow("Note") = RawMaterialsNotesData(0)("Note")
                    Else
                        ' A missing note is created with the permanent note and added to the
                        ' shared notes table, so later fills and FillProductionData find it.
                        Dim newRowNotes As DataRow = RawMaterialsNotesData.Table.NewRow()
                        newRowNotes("ProductRowNumber") = ProductRowNumber
                        newRowNotes("GoodID") = dtRecipeMaterials!GoodID
                        newRowNotes("GoodType") = dtRecipeMaterials!GoodType
                        newRowNotes("Note") = GetPermanentNote()

                        RawMaterialsNotesData.Table.Rows.Add(newRowNotes)
                        newRow("Note") = newRowNotes("Note")
                    End If

                    rawMaterialsTable.Rows.Add(newRow)
                End While
                ' The reader is closed only after every row has been read.
                dtRecipeMaterials.Close()

            Else
                Dim dsRecipeMaterialsInLots As DataSet
                Dim sortString As String
                Dim hTableLotsManagement As New Hashtable
                Dim materialData As THelperUpdateProduction
                Dim foundMaterialID As Boolean
                Dim currentGoodID As Integer
                Dim currentLotName As String
                Dim currentEndDate As Date
                ' Lots are ordered as in the lot version of FillProductionData.
                Dim materialsByLots = lotWorkType
                Select Case materialsByLots
                    Case Setup.Configuration.TWorkMethod.LotsLIFO
                        sortString = " ORDER BY RawMaterialsByObjects.OperationID, store.LotOrder DESC"
                    Case Setup.Configuration.TWorkMethod.LotsFEFO
                        sortString = " ORDER BY RawMaterialsByObjects.OperationID, ISNULL(lots.EndDate,'2050-01-01'), lots.EndDate ASC"
                    Case Else
                        sortString = " ORDER BY RawMaterialsByObjects.OperationID, store.LotOrder ASC"
                End Select

                ' Same per-lot query as in FillProductionData, but with the lot end date, and with
                ' LotID defaulting to 0 instead of 1 when there is no store row.
                sqlCommand = " SELECT RawMaterialsByObjects.GoodID AS GoodID, RawMaterialsByObjects.GoodName," & vbNewLine & _
                    " RawMaterialsByObjects.Qtty * (" & quantity.ToString(Globalization.CultureInfo.InvariantCulture) & ") AS OperationQtty," & vbNewLine & _
                    " ISNULL(store.Qtty, 0) AS StoreQtty, RawMaterialsByObjects.Type AS GoodType, ISNULL(store.Price, 0) AS PriceIn," & vbNewLine & _
                    " ISNULL(store.Lot,'NA') AS LotName, ISNULL(store.ID,0) AS StoreID," & vbNewLine & _
                    " lots.EndDate AS LotEndDate, ISNULL(lots.ID, 0) as LotID" & vbNewLine & _
                    " FROM (((SELECT operations.ID AS OperationID, objects.ID AS ObjectID, operations.GoodID AS GoodID, " & vbNewLine & _
                    " goods.Name AS GoodName, goods.Type AS Type, operations.OperType AS OperType," & vbNewLine & _
                    " operations.Acct AS Acct, operations.Qtty AS Qtty" & vbNewLine & _
                    " FROM objects, operations, goods WHERE goods.ID = operations.GoodID) RawMaterialsByObjects" & vbNewLine & _
                    " LEFT JOIN store ON (RawMaterialsByObjects.ObjectID = store.ObjectID AND RawMaterialsByObjects.GoodID = store.GoodID))" & vbNewLine & _
                    " LEFT JOIN lots ON store.LotID = lots.ID)" & vbNewLine & _
                    " WHERE RawMaterialsByObjects.OperType = " & CInt(TOperType.RecipeIn) & " AND RawMaterialsByObjects.Acct = " & vbNewLine & _
                    " (SELECT Acct FROM operations WHERE OperType = " & CInt(TOperType.RecipeOut) & " AND GoodID = " & goodId & ") AND" & vbNewLine & _
                    " RawMaterialsByObjects.ObjectID = " & ObjectID & sortString

                dsRecipeMaterialsInLots = dbOperations.ExecuteDataset(sqlCommand)

                ' No PrepareMaterials step here, so each lot shows its stored quantity as read,
                ' without deductions for other lines.
                For Each dr As DataRow In dsRecipeMaterialsInLots.Tables(0).Rows
                    materialQuantity = CDbl(dr("OperationQtty"))
                    materialStoreQtty = CDbl(dr("StoreQtty"))
                    currentGoodID = CInt(dr("GoodID"))

                    materialGoodType = CType(dr("GoodType"), GoodType)

                    If IsDBNull(dr("LotName")) Then
                        currentLotName = String.Empty
                    Else
                        currentLotName = CStr(dr("LotName"))
                    End If

                    ' A lot without an end date shows Date.MinValue.
                    If IsDBNull(dr("LotEndDate")) Then
                        currentEndDate = Date.MinValue
                    Else
                        currentEndDate = CDate(dr("LotEndDate"))
                    End If
                    ' The per-material remainder is kept across lot rows, as in the lot version of
                    ' FillProductionData.
                    foundMaterialID = hTableLotsManagement.Contains(currentGoodID)
                    If foundMaterialID = False Then
                        materialData.RemainingQtty = materialQuantity
                        materialData.skipRemaining = False
                    Else
                        materialData = hTableLotsManagement(currentGoodID)
                    End If

                    ' After a lot covers the remainder, later lots of the material add no rows.
                    If Not materialData.skipRemaining Then
                        newRow = rawMaterialsTable.NewRow
                        materialData.ProductID = goodId
                        materialData.MaterialName = CStr(dr("GoodName"))
                        materialData.GoodType = materialGoodType
                        ' A lot smaller than the remainder is taken whole; a lot holding 0 or less
                        ' instead takes the entire remainder and is flagged as not enough stock.
                        If materialData.RemainingQtty > materialStoreQtty Then
                            If materialStoreQtty > 0 Then
                                newRow("Quantity") = materialStoreQtty
                                materialData.RemainingQtty -= materialStoreQtty
                            Else
                                newRow("Quantity") = materialData.RemainingQtty
                                newRow("IsEnoughQtty") = False
                                materialData.RemainingQtty = 0
                            End If
                            materialData.skipRemaining = False
                        Else
                            ' The remainder fits in this lot; subtracting the lot's stock leaves 0
                            ' or less, which keeps the material out of the shortfall rows below.
                            newRow("Quantity") = materialData.RemainingQtty
                            materialData.RemainingQtty -= materialStoreQtty
                            materialData.skipRemaining = True
                        End If

                        If foundMaterialID = False Then
                            hTableLotsManagement.Add(currentGoodID, materialData)
                        Else
                            hTableLotsManagement(currentGoodID) = materialData
                        End If

                        newRow("ProductID") = goodId
                        newRow("MaterialName") = dr("GoodName")
                        newRow("UnitPrice") = dr("PriceIn")
                        newRow("GoodType") = materialGoodType
                        newRow("LotName") = currentLotName
                        newRow("LotEndDate") = currentEndDate
                        ' The amount uses this lot's store price, rounded to 2 places.
                        newRow("Amount") = MIRound(CDbl(newRow("Quantity")) * CDbl(dr("PriceIn")), 2)
                        newRow("LotID") = dr("LotID")
                        newRow("GoodID") = dr("GoodID")

                        ' Notes for lot rows also key on lot ID and lot name, with single quotes
                        ' doubled for the filter literal.
                        RawMaterialsNotesData.RowFilter = "GoodID = " & dr("GoodID").ToString & " AND ProductRowNumber = " & ProductRowNumber & _
                                                           " AND LotID = " & dr("LotID").ToString & " AND LotName = '" & dr("LotName").ToString.Replace("'", "''") & "'"

                        If RawMaterialsNotesData.Count > 0 Then
                            newRow("Note") = RawMaterialsNotesData(0)("Note")
                        Else
                            Dim newRowNotes As DataRow = RawMaterialsNotesData.Table.NewRow()
                            newRowNotes("ProductRowNumber") = ProductRowNumber
                            newRowNotes("LotID") = dr("LotID")
                            newRowNotes("LotName") = dr("LotName")
                            newRowNotes("GoodID") = dr("GoodID")
                            newRowNotes("GoodType") = dr("GoodType")
                            newRowNotes("Note") = GetPermanentNote()

                            RawMaterialsNotesData.Table.Rows.Add(newRowNotes)
                            newRow("Note") = newRowNotes("Note")
                        End If

                        rawMaterialsTable.Rows.Add(newRow)

                    End If
                Next

                ' A material whose lots ran out before the demand was met gets one extra row for
                ' the uncovered part. Demand 10 over lots 4 and 3 gives rows of 4 and 3, plus a
                ' row of 3.
                For Each h As DictionaryEntry In hTableLotsManagement
                    Dim materialRemaining As THelperUpdateProduction = CType(h.Value, THelperUpdateProduction)


                    If materialRemaining.RemainingQtty > 0 Then

                        ' The shortfall row has no lot (LotID 0, LotName " ") and price 0, so it
                        ' adds nothing to Amount.
                        newRow = rawMaterialsTable.NewRow
                        newRow("Quantity") = materialRemaining.RemainingQtty
                        newRow("ProductID") = materialRemaining.ProductID
                        newRow("MaterialName") = materialRemaining.MaterialName
                        newRow("UnitPrice") = 0
                        newRow("LotName") = " "
                        newRow("LotID") = 0
                        newRow("GoodType") = materialRemaining.GoodType
                        newRow("GoodID") = h.Key
                        newRow("IsEnoughQtty") = False
                        ' Notes for shortfall rows are keyed with LotID 0 and LotName " ",
                        ' matching the values written on the row.
                        RawMaterialsNotesData.RowFilter = "GoodID = " & h.Key.ToString & " AND ProductRowNumber = " & ProductRowNumber & _
                                                          " AND LotID = 0 AND LotName = ' '"
                        If RawMaterialsNotesData.Count > 0 Then
                            newRow("Note") = RawMaterialsNotesData(0)("Note")
                        Else
                            Dim newRowNotes As DataRow = RawMaterialsNotesData.Table.NewRow()
                            newRowNotes("ProductRowNumber") = ProductRowNumber
                            newRowNotes("LotID") = 0
                            newRowNotes("LotName") = " "
                            newRowNotes("GoodID") = h.Key.ToString
                            newRowNotes("GoodType") = materialRemaining.GoodType
                            newRowNotes("Note") = GetPermanentNote()

                            RawMaterialsNotesData.Table.Rows.Add(newRowNotes)
                            newRow("Note") = newRowNotes("Note")
                        End If
                        rawMaterialsTable.Rows.Add(newRow)

                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Sets the line's PriceIn from rawMaterialsTable, so FillRawMaterials must have been run
        ''' for the same line first.
        ''' </summary>
        Public Sub CalculateProductsPriceIn(ByVal rowIndex As Integer)
            Dim qttyfinal As Double
            Dim currentGoodID As Integer = CInt(OperationTable.Rows(rowIndex)("GoodID"))
            Dim quantity As Double = CDbl(OperationTable.Rows(rowIndex)("Quantity"))
            ' The sum covers rows whose ProductID is this line's GoodID; SUM over no rows gives
            ' DBNull, which is read as 0.
            Dim amount As Object = rawMaterialsTable.Compute("SUM(Amount)", "ProductID = " & currentGoodID)
            If IsDBNull(amount) Then
                qttyfinal = 0
            Else
                qttyfinal = CDbl(amount)
            End If
            ' The amounts were built for Quantity × Ratio but are divided by Quantity alone, for
            ' example 4.00 / 8 = 0.5. A zero or negative quantity sets PriceIn to 0 instead of
            ' dividing.
            If quantity > 0 Then
                If Command.ToLowerInvariant.Contains("roundup") Then
                    OperationTable.Rows(rowIndex)("PriceIn") = MIRoundUp(qttyfinal / quantity, priceDecimalPlaces)
                Else
                    OperationTable.Rows(rowIndex)("PriceIn") = qttyfinal / quantity
                End If


            Else
                OperationTable.Rows(rowIndex)("PriceIn") = 0
            End If
        End Sub


    End Class
End Namespace
