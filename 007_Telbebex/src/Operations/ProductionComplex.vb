' Turns complex-production documents into stock movements. Each operation row names a product made
' from a recipe. The recipe's component lines are operations of type ComplexRecipeIn whose Acct is
' the recipe number, and they are scaled by the ratio of the row's quantity to the quantity the
' recipe yields. PrepareOperation walks the operation rows and, through one of two
' FillProductionData overloads, writes consumed materials (Sign -1) and produced goods (Sign 1)
' into the inherited production table, splitting materials across lots when lots are active.
' FillRecipeQtty, FillRawMaterials and CalculateProductsPriceIn serve editing: they keep every
' product of one recipe at the same ratio, build a costed raw-material preview, and spread that
' cost over the products as incoming prices.
#Region " Option "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup

#End Region

Namespace Operations
''' <summary>
''' Builds on ProductionBase, which supplies OperationTable, productionTable, rawMaterialsTable, the
''' RawMaterialsNotesData view, the lot settings and the database access used throughout this class.
''' </summary>
Public Class ProductionComplex : Inherits ProductionBase

#Region " Declarations "

    ''' <summary>
    ''' Recipe IDs whose materials have already been written into the production table in the
    ''' current PrepareOperation pass. The list is created only there, so both FillProductionData
    ''' overloads depend on PrepareOperation having run first. Several product rows of one recipe
    ''' share a recipe ID, and this list keeps their common materials from being consumed once per
    ''' product.
    ''' </summary>
    Private m_recipeNumbers As ArrayList
    ''' <summary>
    ''' Backing value of the RecipeID property; inside this class only the property touches it,
    ''' while per-row recipe IDs live in the RecipeID column of OperationTable.
    ''' </summary>
    Private m_recipeID As Integer

#End Region

#Region " Constructor "
    ''' <summary>
    ''' Passes both databases and the configuration to the base class, then marks the instance with
    ''' the complex-production operation type.
    ''' </summary>
    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal currentConfig As Configuration)
        MyBase.New(dbApp, dbRepl, currentConfig)
        Me.m_operType = TOperType.ComplexProduction
    End Sub

#End Region

#Region " Readonly Properties "

    ''' <summary>
    ''' Operation type for the produced side of the document; OperTypeOut below gives the type for
    ''' the consuming side.
    ''' </summary>
    Protected Overrides ReadOnly Property OperTypeIn() As TOperType
        Get
            Return TOperType.ComplexProduction
        End Get
    End Property

    Protected Overrides ReadOnly Property OperTypeOut() As TOperType
        Get
            Return TOperType.ComplexProductionOut
        End Get
    End Property

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the ID of recipe for the related operation.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RecipeID() As Integer
        Get
            Return m_recipeID
        End Get
        Set(ByVal Value As Integer)
            Me.m_recipeID = Value
        End Set
    End Property

 #End Region

#Region " Methods "
    ''' <summary>
    ''' Non-lot variant. For a recipe ID not yet seen in this pass, it reads the recipe's component
    ''' lines joined with goods and this object's store, scales each by operationQtty / productQtty
    ''' and adds one consumption row per material. It then adds the product row in every case.
    ''' Example: a recipe that yields 2, on a row asking for 6, turns a component line of 4 into 12.
    ''' Because the store join is an inner join, a component with no store row for ObjectID gets no
    ''' consumption row.
    ''' </summary>
    Private Sub FillProductionData(ByVal goodID As Integer, ByVal recipeNumber As Integer, ByVal operationQtty As Double, _
ByVal productQtty As Double, ByVal goodType As GoodType, ByVal priceIn As Double, ByVal note As String, ByVal rowIndex As Integer, ByVal recipeID As Integer)
        ' When the recipe ID is already in m_recipeNumbers, the materials are skipped, so a second
        ' product of the same recipe only adds its own product row.
        If Not Me.m_recipeNumbers.Contains(recipeID) Then

            Dim strSql As String
            ' The ratio is written into the SQL text with the invariant culture so a decimal comma
            ' from the user's locale cannot break the statement; the recipe number and object ID
            ' are bound as parameters in the order of the question marks.
            strSql = " SELECT o.GoodID AS GoodID, (o.Qtty * " & (operationQtty / productQtty).ToString(Globalization.CultureInfo.InvariantCulture) & ") AS Quantity," & vbCrLf & _
            " g.PriceIn AS PriceIn, g.Name AS GoodName, g.IsRecipe AS IsRecipe, s.Qtty AS StoreQtty, g.Type AS GoodType" & _
            vbCrLf & " FROM operations o, goods g, store s" & vbCrLf & " WHERE o.GoodID = g.ID AND " & _
                    "o.OperType= " & CStr(TOperType.ComplexRecipeIn) & " AND" & vbCrLf & " o.Acct = ? AND " & _
            "o.GoodID = s.GoodID AND s.ObjectID = ?"

            Dim ProductionDataTable As DataTable = dbOperations.ExecuteDataset(strSql, New Object() {recipeNumber, Me.ObjectID}).Tables(0)

            For Each rawMaterials As DataRow In ProductionDataTable.Rows
                Dim goodName As String = CStr(rawMaterials("GoodName"))
                Dim quantity As Double = CDbl(rawMaterials("Quantity"))
                Dim storeQtty As Double = CDbl(rawMaterials("StoreQtty"))
                Dim goodToDecrease As Integer = CInt(rawMaterials("GoodID"))
                Dim priceInRawMaterials As Double = CDbl(rawMaterials("PriceIn"))
                Dim goodTypeFromDataSet As GoodType = CType(rawMaterials("GoodType"), GoodType)
                ' Material rows carry Sign -1 and IsRecipe False, point back to their product row
                ' through ProductRowIndex, and keep the recipe ID in InternalNo; StoreQtty is the
                ' whole store quantity of the good, with no split by lot.
                Dim row As DataRow = Me.productionTable.NewRow()
                row("Acct") = 1
                row("GoodID") = goodToDecrease ' Identifies the good which will produce part(or the entire) production of the complex good.
                row("Name") = goodName
                row("Quantity") = quantity
                row("StoreQtty") = storeQtty
                row("GoodType") = goodTypeFromDataSet
                row("PriceIn") = priceInRawMaterials
                row("Sign") = -1
                row("IsRecipe") = False
                row("ProductRowIndex") = rowIndex
                row("InternalNo") = recipeID

                ' Each lookup sets its own RowFilter before reading because the notes view is
                ' shared by every method here; a note already entered for this material in this
                ' recipe is reused.
                Me.RawMaterialsNotesData.RowFilter = "GoodID = " & goodToDecrease & " AND RecipeID = " & recipeID
                If Me.RawMaterialsNotesData.Count > 0 Then
                    row("Note") = Me.RawMaterialsNotesData(0)("Note")
                End If

                Me.productionTable.Rows.Add(row)
            Next

            ' The recipe ID is recorded only after all its materials are in the table.
            Me.m_recipeNumbers.Add(recipeID)
        End If

        ' Product row: Sign 1 and IsRecipe True, with the quantity, price and note the user
        ' entered on the operation row.
        Dim complexRow As DataRow = Me.productionTable.NewRow()
        complexRow("Acct") = 1
        complexRow("GoodID") = goodID
        complexRow("Quantity") = operationQtty
        complexRow("GoodType") = goodType

        complexRow("Sign") = 1
        complexRow("PriceIn") = priceIn
        complexRow("IsRecipe") = True
        complexRow("ProductRowIndex") = rowIndex
        complexRow("InternalNo") = recipeID
        complexRow("Note") = note

        Me.productionTable.Rows.Add(complexRow)
    End Sub

    ''' <summary>
    ''' Lot-aware variant. It reads the recipe components joined to every lot of each component in
    ''' this object's store, ordered by the configured lot method. PrepareMaterials then subtracts
    ''' stock already claimed by earlier rows of this pass. Each component's scaled quantity is
    ''' split over its lots in that order, and whatever no lot covers ends in a row with LotID 0 and
    ''' a one-space lot name. The product row is added in every case, carrying the lot chosen for
    ''' it.
    ''' </summary>
    Private Sub FillProductionData(ByVal goodID As Integer, ByVal recipeNumber As Integer, ByVal operationQtty As Double, _
       ByVal productQtty As Double, ByVal goodType As GoodType, ByVal goodLot As String, ByVal goodPriceIn As Double, _
       ByVal lotID As Integer, ByVal note As String, ByVal rowIndex As Integer, ByVal recipeID As Integer)
        Dim strSql As String
        Dim lotOrder As String
        Dim isEnoughQuantity As Boolean
        Dim updateData As THelperUpdateProduction
        Dim materialsHash As New Hashtable
        Dim row As DataRow

        ' LIFO takes lots by descending LotOrder. FEFO sorts by end date, giving undated lots a
        ' fixed late date so they come last. Any other method takes ascending LotOrder.
        ' OperationID is the first key so the lots of each recipe line stay together.
        Select Case Me.lotWorkType
            ' Under the FIFO setting, lots come in descending LotOrder.
            Case Configuration.TWorkMethod.FIFO
                lotOrder = " ORDER BY " & _
                "RawMaterialsByObjects.OperationID, store.LotOrder DESC"
            ' The Expiry setting orders lots by end date; the ISNULL default places lots without
            ' an end date after dated ones.
            Case Configuration.TWorkMethod.Expiry
                lotOrder = " ORDER BY " & _
                "RawMaterialsByObjects.OperationID, ISNULL(lots.EndDate, '2050-01-01'), lots.EndDate ASC"
            ' Any other lot method takes lots in ascending LotOrder.
            Case Else
                lotOrder = " ORDER BY " & _
                "RawMaterialsByObjects.OperationID, store.LotOrder ASC"
        End Select

        ' Same once-per-recipe rule as the non-lot variant: later products of this recipe ID add
        ' only their own row.
        If Not Me.m_recipeNumbers.Contains(recipeID) Then
            ' The inner query pairs each component line with every object and is then narrowed to
            ' ObjectID. The LEFT JOINs keep components without stock, for which ISNULL gives
            ' StoreQtty 0, price 0, StoreID 0, a one-space lot name and LotID 1.
            strSql = _
        " SELECT RawMaterialsByObjects.GoodID AS GoodID, RawMaterialsByObjects.GoodName AS GoodName," & vbCrLf & _
        " RawMaterialsByObjects.IsRecipe AS IsRecipe," & vbCrLf & _
        " RawMaterialsByObjects.Qtty * (" & (operationQtty / productQtty).ToString(Globalization.CultureInfo.InvariantCulture) & ") AS OperationQtty," & vbCrLf & _
        " ISNULL(store.Qtty, 0) AS StoreQtty, RawMaterialsByObjects.Type AS GoodType, ISNULL(store.Price, 0) AS PriceIn," & vbCrLf & _
        " ISNULL(store.ID,0) AS StoreID, ISNULL(store.Lot,' ') AS LotName, ISNULL(store.LotID,1) AS LotID" & vbCrLf & _
        " FROM ((SELECT operations.ID AS OperationID, objects.ID AS ObjectID, operations.GoodID AS GoodID," & vbCrLf & _
        " goods.Name AS GoodName, goods.IsRecipe, goods.Type, operations.OperType AS OperType," & vbCrLf & _
        " operations.Acct AS Acct, operations.Qtty AS Qtty" & vbCrLf & _
        " FROM objects, operations, goods" & vbCrLf & _
        " WHERE goods.ID = operations.GoodID) RawMaterialsByObjects" & vbCrLf & _
        " LEFT JOIN store ON (RawMaterialsByObjects.ObjectID = store.ObjectID AND " & _
        "RawMaterialsByObjects.GoodID = store.GoodID))" & vbCrLf & _
        " LEFT JOIN lots ON store.LotID = lots.ID " & _
        "WHERE RawMaterialsByObjects.OperType = " & CStr(TOperType.ComplexRecipeIn) & " AND" & vbCrLf & _
        " RawMaterialsByObjects.Acct = ? AND " & _
        "RawMaterialsByObjects.ObjectID = ?"

            ' With lot tracking configured, rows with negative store quantity are left out, so
            ' they never take part of a consumption.
            If Config.Lot Then
                strSql &= " AND ISNULL(store.Qtty, 0) >= 0 "
            End If

            strSql &= lotOrder

            Dim dtProductionData As DataTable = dbOperations.ExecuteDataset(strSql, New Object() {recipeNumber, Me.ObjectID}).Tables(0)

            ' Must run before the split below. It lowers StoreQtty by what rows already in
            ' productionTable take from the same lot, and moves lots emptied that way to the end
            ' of the table.
            PrepareMaterials(dtProductionData)

            For Each rawMaterials As DataRow In dtProductionData.Rows
                Dim goodName As String = CStr(rawMaterials("GoodName"))
                Dim quantity As Double = CDbl(rawMaterials("OperationQtty"))
                Dim storeQtty As Double = CDbl(rawMaterials("StoreQtty"))
                Dim goodToDecrease As Integer = CInt(rawMaterials("GoodID"))
                Dim materialLot As String = CStr(rawMaterials("LotName"))
                Dim priceInRawMaterials As Double = CDbl(rawMaterials("PriceIn"))
                Dim lotIDRawMaterials As Integer = CInt(rawMaterials("LotID"))
                Dim goodTypeFromDataSet As GoodType = CType(rawMaterials("GoodType"), GoodType)

                ' materialsHash maps GoodID to the quantity of that component still to be placed.
                ' The first row of a good starts it at the full scaled quantity; later lot rows of
                ' the same good continue from what is left.
                isEnoughQuantity = materialsHash.Contains(goodToDecrease)

                updateData.ProductID = 0
                updateData.MaterialName = String.Empty

                If Not isEnoughQuantity Then
                    updateData.RemainingQtty = quantity
                    updateData.skipRemaining = False
                    'Add MaterialName and GoodType to the StructTheperUpdate structure.
                    updateData.MaterialName = goodName
                    updateData.GoodType = goodTypeFromDataSet
                Else
                    ' The hash entry is copied into updateData, changed there and written back
                    ' below; without the write-back, the next lot of the same good would see the
                    ' old remainder.
                    updateData = CType(materialsHash(goodToDecrease), THelperUpdateProduction)
                End If

                ' Once a good's quantity is fully placed (skipRemaining), its remaining lots get
                ' no row.
                If Not updateData.skipRemaining Then
                    row = Me.productionTable.NewRow
                    row("Acct") = 1

                    row("GoodID") = goodToDecrease ' Identifies the good which will produce part(or the entire) production of the complex good.
                    row("Name") = goodName

                    'StoreQtty is for rounding up the remaining quantity and to check when the rest of store quantity goes to zero.
                    'and than processes the next quantity.
                    row("StoreQtty") = MIRound(storeQtty, Config.DecimalPlacesQuantity)

                    row("GoodType") = goodTypeFromDataSet
                    row("Sign") = -1
                    row("IsRecipe") = False
                    row("PriceIn") = priceInRawMaterials
                    row("LotName") = materialLot
                    row("LotID") = lotIDRawMaterials

                    row("ProductRowIndex") = rowIndex
                    row("InternalNo") = recipeID

                    ' The note key includes the lot ID and lot name, so each lot of a material
                    ' keeps its own note; quotes in the lot name are doubled for the filter
                    ' expression.
                    RawMaterialsNotesData.RowFilter = "GoodID = " & goodToDecrease & " AND RecipeID = " & recipeID & " AND LotID = " & _
                    lotIDRawMaterials & " AND LotName = '" & materialLot.Replace("'", "''") & "'"
                    If RawMaterialsNotesData.Count > 0 Then
                        row("Note") = RawMaterialsNotesData(0)("Note")
                    End If

                    ' Example for a component needing 10: a lot with 4 in stock takes 4 and leaves
                    ' 6, and a next lot with 8 takes the 6 and sets skipRemaining. If that next
                    ' lot has 0 stock or no store row, it takes all 6 anyway and the remainder
                    ' drops to 0.
                    If updateData.RemainingQtty > storeQtty Then
                        If storeQtty > 0 Then
                            row("Quantity") = MIRound(storeQtty, Config.DecimalPlacesQuantity)
                            updateData.RemainingQtty -= storeQtty
                        Else
                            row("Quantity") = MIRound(updateData.RemainingQtty, Config.DecimalPlacesQuantity)
                            updateData.RemainingQtty = 0

                        End If

                        updateData.skipRemaining = False
                    Else
                        ' The lot that covers the rest takes the unrounded remainder, unlike the
                        ' two rounded branches above.
                        row("Quantity") = updateData.RemainingQtty
                        updateData.RemainingQtty = 0
                        updateData.skipRemaining = True
                    End If

                    ' The good is added on its first row and its entry is overwritten on each
                    ' later row.
                    If Not isEnoughQuantity Then
                        materialsHash.Add(goodToDecrease, updateData)
                    Else
                        materialsHash(goodToDecrease) = updateData
                    End If

                    Me.productionTable.Rows.Add(row)
                End If
            Next

            'Listing seperately for the material which are not present in the store
            For Each item As DictionaryEntry In materialsHash
                updateData = CType(item.Value, THelperUpdateProduction)
                ' A positive remainder means the good's lots ran out with no zero-stock row to
                ' absorb the rest. For example, lots of 4 and 3 against a need of 10 leave 3,
                ' which goes into one extra row with price 0, LotID 0 and a one-space lot name.
                If updateData.RemainingQtty > 0 Then
                    'Add material which is missing from store but we have the quantity to output (compensate for return).
                    row = Me.productionTable.NewRow
                    row("Quantity") = updateData.RemainingQtty
                    row("PriceIn") = 0
                    row("LotName") = " "
                    row("GoodID") = item.Key
                    row("GoodType") = updateData.GoodType
                    row("Sign") = -1
                    row("Name") = updateData.MaterialName
                    row("LotID") = 0
                    row("ProductRowIndex") = rowIndex
                    row("InternalNo") = recipeID
                    RawMaterialsNotesData.RowFilter = "GoodID = " & item.Key.ToString & " AND RecipeID = " & recipeID & " AND LotID = 0 AND LotName = ' '"
                    If RawMaterialsNotesData.Count > 0 Then
                        row("Note") = RawMaterialsNotesData(0)("Note")
                    End If
                    Me.productionTable.Rows.Add(row)
                End If
            Next

            Me.m_recipeNumbers.Add(recipeID)

        End If

        ' The product row takes the lot name and lot ID passed in from PrepareOperation, where the
        ' lot ID may just have been re-resolved.
        Dim complexRow As DataRow = Me.productionTable.NewRow()
        complexRow("Acct") = 1
        complexRow("GoodID") = goodID
        complexRow("Quantity") = operationQtty
        complexRow("GoodType") = goodType
        complexRow("Sign") = 1
        complexRow("IsRecipe") = True
        complexRow("PriceIn") = goodPriceIn
        complexRow("LotName") = goodLot
        complexRow("LotID") = lotID


        complexRow("ProductRowIndex") = rowIndex
        complexRow("InternalNo") = recipeID
        complexRow("Note") = note

        Me.productionTable.Rows.Add(complexRow)
    End Sub

    '''<summary>
    ''' Prepares the raw material table which will be inserted later in the OperationGoodLots dataset with all the necessary details.
    ''' </summary>
    ''' <param name="dtMaterials">The "DataTable" consist of all materials which will have consumptions.</param>
    ''' <remarks></remarks>
    Private Sub PrepareMaterials(ByVal dtMaterials As DataTable)
        Dim filter As String
        Dim goodNumber As Integer
        Dim materialQty As Double

        ' IsProcessed marks store rows touched by the subtraction below; it starts at 0 so that
        ' only touched rows become candidates for moving.
        Dim isProcessedColumn As New DataColumn("IsProcessed", GetType(Integer)) ' New column added to the dataset.
        isProcessedColumn.DefaultValue = 0
        dtMaterials.Columns.Add(isProcessedColumn)

        ' Each row already in productionTable, whether a material or a product from earlier rows
        ' in this pass, is matched against the new query result by good, lot name, price and lot
        ' ID. The match is limited to goods whose IsRecipe flag in the query is false.
        For Each material As DataRow In Me.productionTable.Rows

            ' Lot name quotes are doubled and the price is formatted with the invariant culture so
            ' the filter expression parses in any locale.
            filter = "GoodID=" & CStr(material("GoodID")) & " AND LotName='" & CStr(material("LotName")).Replace("'", "''") & "' AND PriceIn=" & _
            CDbl(material("PriceIn")).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND LotID=" & CStr(material("LotID")) & " AND IsRecipe=False"
            goodNumber = 0
            materialQty = 0

            dtMaterials.DefaultView.RowFilter = filter

            ' Walks the matching lot rows in view order; materialQty carries the part of the
            ' claimed quantity that one lot could not hold over to the next match.
            Do While (dtMaterials.DefaultView.Count > 0) AndAlso (goodNumber < dtMaterials.DefaultView.Count)
                ' A lot holding at least the full claimed quantity is reduced by it.
                If CDbl(dtMaterials.DefaultView(goodNumber)("StoreQtty")) >= CDbl(material("Quantity")) Then
                    dtMaterials.DefaultView(goodNumber)("StoreQtty") = CDbl(dtMaterials.DefaultView(goodNumber)("StoreQtty")) - CDbl(material("Quantity"))
                    dtMaterials.DefaultView(goodNumber)("IsProcessed") = True
                    goodNumber += 1
                ElseIf materialQty > 0 Then
                    ' With a carried amount, the next lot is reduced by the carry, or emptied if
                    ' it holds less, with the carry shrinking by what that lot held.
                    If CDbl(dtMaterials.DefaultView(goodNumber)("StoreQtty")) >= materialQty Then
                        dtMaterials.DefaultView(goodNumber)("StoreQtty") = CDbl(dtMaterials.DefaultView(goodNumber)("StoreQtty")) - materialQty
                        dtMaterials.DefaultView(goodNumber)("IsProcessed") = True
                        goodNumber += 1
                    Else
                        materialQty -= CDbl(dtMaterials.DefaultView(goodNumber)("StoreQtty"))
                        dtMaterials.DefaultView(goodNumber)("StoreQtty") = 0
                        dtMaterials.DefaultView(goodNumber)("IsProcessed") = True
                        goodNumber += 1
                    End If
                Else
                    ' First shortfall: the lot is emptied and the uncovered part starts the carry.
                    ' For example, a claim of 5 against 3 in stock leaves a carry of 2 for the
                    ' next match.
                    materialQty = CDbl(material("Quantity")) - CDbl(dtMaterials.DefaultView(goodNumber)("StoreQtty"))
                    dtMaterials.DefaultView(goodNumber)("StoreQtty") = 0
                    dtMaterials.DefaultView(goodNumber)("IsProcessed") = True
                    goodNumber += 1
                End If
            Loop
        Next

        ' Lots emptied by the subtraction whose IsRecipe is 0 are re-added as a fresh row at the
        ' end of the table and the original is removed. The lot split in FillProductionData
        ' therefore reaches them only after lots that still hold stock.
        For i As Integer = 0 To dtMaterials.Rows.Count - 1
            If CDbl(dtMaterials.Rows(i)("StoreQtty")) = 0 And CBool(dtMaterials.Rows(i)("IsProcessed")) And CDbl(dtMaterials.Rows(i)("IsRecipe")) = 0 Then
                dtMaterials.Rows(i)("IsProcessed") = False
                ' The copy takes the ten query columns by position; IsProcessed falls back to its
                ' default of 0, so the moved row is not moved a second time.
                dtMaterials.Rows.Add(dtMaterials.Rows(i)(0), dtMaterials.Rows(i)(1), dtMaterials.Rows(i)(2), dtMaterials.Rows(i)(3), dtMaterials.Rows(i)(4), dtMaterials.Rows(i)(5), dtMaterials.Rows(i)(6), dtMaterials.Rows(i)(7), dtMaterials.Rows(i)(8), dtMaterials.Rows(i)(9))
                dtMaterials.Rows.RemoveAt(i)
                ' Steps back so the row that slid into position i is checked too; the row count
                ' stays the same because each move adds one row and removes one.
                i -= 1
            End If
        Next
        ' Commits the edits and moves so the table holds plain unchanged rows before the split
        ' reads it.
        dtMaterials.AcceptChanges()
    End Sub

#Region " Overrides "

    ''' <summary>
    ''' Adds per-row recipe data to the base operation table, each column defaulting to 0. These are
    ''' the recipe number that selects component lines, the recipe ID shared by the products of one
    ''' recipe, the quantity the recipe yields for this product, and the ratio set by
    ''' FillRecipeQtty.
    ''' </summary>
    Protected Overrides Sub InitOperationTables()
        MyBase.InitOperationTables()

        Dim recipeNumberColumn As New DataColumn("RecipeNumber", GetType(Integer))
        recipeNumberColumn.DefaultValue = 0
        Me.OperationTable.Columns.Add(recipeNumberColumn)

        Dim recipeIDColumn As New DataColumn("RecipeID", GetType(Integer))
        recipeIDColumn.DefaultValue = 0
        Me.OperationTable.Columns.Add(recipeIDColumn)

        Dim productQuantityColumn As New DataColumn("ProductQtty", GetType(Double))
        productQuantityColumn.DefaultValue = 0
        Me.OperationTable.Columns.Add(productQuantityColumn)

        Dim qttyRatio As New DataColumn("QttyRatio", GetType(Double))
        qttyRatio.DefaultValue = 0
        Me.OperationTable.Columns.Add(qttyRatio)
        qttyRatio.Dispose()
    End Sub

    Protected Overrides Sub PrepareOperation()
        ' Clearing the table and recreating m_recipeNumbers make each pass independent; without
        ' the reset, materials of a recipe ID handled in an earlier pass would be skipped.
        Me.productionTable.Clear()
        Me.m_recipeNumbers = New ArrayList
        ' rowIndex counts every operation row, skipped ones included, so ProductRowIndex matches
        ' the row's position in OperationTable.
        Dim rowIndex As Integer = 0

        ' Rows are handled in table order; in lot mode, each later row sees the stock already
        ' claimed by earlier ones through PrepareMaterials.
        For Each rowOperation As DataRow In Me.OperationTable.Rows
            ' Only rows with a non-blank name and a positive GoodID produce movements.
            If rowOperation("Name").ToString.Trim <> String.Empty AndAlso CInt(rowOperation("GoodID")) > 0 Then ' Clean rows are populated in the grid.
                Dim goodId As Integer = CInt(rowOperation("GoodID"))
                Dim recipeNumber As Integer = CInt(rowOperation("RecipeNumber"))
                Dim operationQtty As Double = CDbl(rowOperation("Quantity"))
                Dim recipeQtty As Double = CDbl(rowOperation("ProductQtty")) ' Adds the productQtty to be processed for price calculation.
                Dim goodName As String = CStr(rowOperation("Name"))
                Dim priceIn As Double = CDbl(rowOperation("PriceIn"))
                Dim recipeID As Integer = CInt(rowOperation("RecipeID"))
                Dim note As String = If(IsDBNull(rowOperation("Note")), "", CStr(rowOperation("Note")))
                Dim goodType As GoodType = CType(rowOperation("GoodType"), GoodType)
                'Call to generic function to fill raw materials table by adding lots parameters and taking into consideration
                'if lots are active or not
                If Me.IsLotsActive Then
                    Dim lotName As String = CStr(rowOperation("LotName"))
                    ' GetOperationLots may return a lot other than the one on the row; the row is
                    ' updated so that it matches the lot given to the product row.
                    Dim lotID As Integer = GetOperationLots(rowOperation)

                    If lotID <> CInt(rowOperation("LotID")) Then ' If the lotID is different
                        rowOperation("LotID") = lotID ' Assign the new lotID to the row.
                    End If

                    FillProductionData(goodId, recipeNumber, operationQtty, recipeQtty, goodType, lotName, priceIn, lotID, note, rowIndex, recipeID)
                Else
                    FillProductionData(goodId, recipeNumber, operationQtty, recipeQtty, goodType, priceIn, note, rowIndex, recipeID)
                End If
            End If
            rowIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Builds a new operation row from complex operation data; CType throws if opData is another
    ''' type. The row is added to the table, and with lots active a matching lots row is added,
    ''' keyed by the new row's RowNumber. ModifyOperationRow and FillRecipeQtty reach such rows
    ''' through GetChildRows("GoodLots").
    ''' </summary>
    Public Overrides Function AddOperationRow(ByVal opData As OperationData) As DataRow
        Dim newRow As DataRow = Me.OperationTable.NewRow
        Try
            ' skipCalculateTotal stays set while fields are filled, and the Finally clears it even
            ' when the cast or a column write throws; the total is computed by the explicit
            ' CalculateTotal call at the end.
            Me.skipCalculateTotal = True
            Dim complexOpData As ProductionComplexOperationData = CType(opData, ProductionComplexOperationData)
            FillBaseDataInOperationRow(newRow, opData, 0)
            newRow("RecipeNumber") = complexOpData.RecipeNumber
            newRow("ProductQtty") = complexOpData.ProductQuantity
            newRow("RecipeID") = complexOpData.RecipeID

            newRow("Note") = complexOpData.Note

            Me.OperationTable.Rows.Add(newRow)

            If Me.IsLotsActive Then
                ' A serial number or location of Nothing is replaced by an empty string before it
                ' is copied into the lots row.
                If opData.SerialNo Is Nothing Then
                    opData.SerialNo = String.Empty
                End If
                If opData.Location Is Nothing Then
                    opData.Location = String.Empty
                End If
                newRow("LotName") = opData.Lot

                newRow("LotID") = opData.LotID

                ' Create a new DataRow in the _lotsTable to contain the GoodLot information.
                Dim lotsRow As DataRow = Me.m_lotsTable.NewRow
                lotsRow("OperationID") = newRow("RowNumber")
                lotsRow("GoodID") = opData.GoodID
                lotsRow("SerialNo") = opData.SerialNo
                lotsRow("EndDate") = opData.EndDate
                lotsRow("ProductionDate") = opData.EndDate
                lotsRow("Location") = opData.Location
                Me.m_lotsTable.Rows.Add(lotsRow)
            End If
            Me.CalculateTotal()
            Return newRow
        Finally
            Me.skipCalculateTotal = False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites an existing row from new data and returns silently when the data is not complex
    ''' operation data. With lots active, it sets the row's lot and blanks serial, dates and
    ''' location on the row's GoodLots child rows.
    ''' </summary>
    Public Overrides Sub ModifyOperationRow(ByVal rowToModify As DataRow, ByVal opData As OperationData)
        Try
            Dim complexOpData As ProductionComplexOperationData = TryCast(opData, ProductionComplexOperationData)
            If complexOpData Is Nothing Then
                Exit Sub
            End If
            ' Raised only after the type check, so the early exit leaves the flag untouched; the
            ' Finally clears it on every other path.
            Me.skipCalculateTotal = True

            Me.FillBaseDataInOperationRow(rowToModify, opData, CInt(rowToModify("RowNumber")))

            If Not complexOpData Is Nothing Then
                rowToModify("RecipeNumber") = complexOpData.RecipeNumber
                rowToModify("ProductQtty") = complexOpData.ProductQuantity
                rowToModify("RecipeID") = complexOpData.RecipeID
            Else
                rowToModify("RecipeNumber") = 1
                rowToModify("ProductQtty") = 0
                rowToModify("RecipeID") = 0
            End If


            If Me.IsLotsActive Then
                rowToModify("LotName") = opData.Lot
                rowToModify("LotID") = opData.LotID

                Dim lots() As DataRow = rowToModify.GetChildRows("GoodLots")
                For Each l As DataRow In lots
                    l("SerialNo") = String.Empty
                    l("EndDate") = DBNull.Value
                    l("ProductionDate") = DBNull.Value
                    l("Location") = String.Empty
                Next
            End If
            Me.CalculateTotal()

        Finally
            Me.skipCalculateTotal = False
        End Try
    End Sub

    Public Overrides Function GetSpecificColumns() As String()
        Return New String() {"PriceIn"}
    End Function

    Protected Overrides Function GetExceptionBaseColumns() As String()
        Return New String() {"Currency"}
    End Function

    ''' <summary>
    ''' The caption and the help keyword below both come from the same tooltip resource string.
    ''' </summary>
    Public Overrides Function GetCaptionText() As String
        Return Resources.Dictionary.GetResource("strComplexProductionTooltip")
    End Function

    ''' <summary>
    ''' The icon is read from the resource manager with the invariant culture, so it does not vary
    ''' with the UI language.
    ''' </summary>
    Public Overrides Function GetOperationIcon() As System.Drawing.Icon
        Return CType(RM.GetObject("IconProductionComplex", Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
    End Function

    Public Overrides Function GetHelpKeyword() As String
        Return Resources.Dictionary.GetResource("strComplexProductionTooltip")
    End Function

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Takes the edited row's quantity divided by its ProductQtty as the recipe ratio, and applies
    ''' it to every row with the same RecipeID. Each such row gets that QttyRatio and a Quantity of
    ''' ratio times its own ProductQtty. Example: a recipe yields 2 of A and 1 of B; setting A to 6
    ''' gives a ratio of 3, so B becomes 3. A row with ProductQtty 0 changes nothing.
    ''' </summary>
    Public Sub FillRecipeQtty(ByVal rowIndex As Integer)
        Dim operationQuantity As Double = CDbl(Me.OperationTable.Rows(rowIndex)("Quantity"))
        Dim productQuantity As Double = CDbl(Me.OperationTable.Rows(rowIndex)("ProductQtty"))
        Dim recipeNumber As Integer = CInt(Me.OperationTable.Rows(rowIndex)("RecipeNumber"))
        Dim qttyRatio As Double ' Made declaration here to avoid error.
        Dim recipeID As Integer = CInt(Me.OperationTable.Rows(rowIndex)("RecipeID"))
        Dim IDRecipe As Integer
        Dim priceIn As Double = CDbl(Me.OperationTable.Rows(rowIndex)("PriceIn"))

        Dim note, sn, loc As String
        Dim expDate, prdDate As String
        note = String.Empty
        sn = String.Empty
        loc = String.Empty

        If Me.IsLotsActive Then
            Dim lotName As String = CStr(Me.OperationTable.Rows(rowIndex)("LotName"))
            sn = CStr(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("SerialNo"))
            loc = CStr(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("Location"))

            If Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("EndDate") Is DBNull.Value Then
                expDate = String.Empty
            ElseIf CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("EndDate")) = Nothing Then
                expDate = String.Empty
            Else
                expDate = CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("EndDate")).ToShortDateString
            End If

            If Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("ProductionDate") Is DBNull.Value Then
                prdDate = String.Empty
            ElseIf CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("ProductionDate")) = Nothing Then
                prdDate = String.Empty
            Else
                prdDate = CDate(Me.OperationTable.Rows(rowIndex).GetChildRows("GoodLots")(0)("ProductionDate")).ToShortDateString
            End If
        End If

        If productQuantity <> 0 Then
            Me.skipCalculateTotal = True
            qttyRatio = operationQuantity / productQuantity
            Me.OperationTable.Rows(rowIndex)("QttyRatio") = qttyRatio

            ' The match is on RecipeID alone, so the edited row is rewritten too, with the same
            ' quantity it already had.
            For Each row As DataRow In Me.OperationTable.Rows
                IDRecipe = CInt(row("RecipeID"))
                If recipeID = IDRecipe Then
                    row("QttyRatio") = qttyRatio
                    row("Quantity") = qttyRatio * CDbl(row("ProductQtty"))
                End If
            Next

            Me.skipCalculateTotal = False
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the raw-material preview for one operation row. It scales the component lines of
    ''' the row's RecipeNumber by the row's stored QttyRatio, so FillRecipeQtty should have set that
    ''' ratio first. Without lots, each component becomes one row priced from the goods table. With
    ''' lots, the quantity is split over lots as in the lot-aware FillProductionData, plus a
    ''' shortfall row of price 0.
    ''' </summary>
    Public Sub FillRawMaterials(ByVal rowIndex As Integer, ByVal RecipeID As Integer)
        Dim row As DataRow = Me.OperationTable.Rows(rowIndex)
        Dim productID As Integer = CInt(row("RecipeNumber"))
        Dim ratio As Double = CDbl(row("QttyRatio"))
        Dim operationQtty, storeQtty, remainingQtty As Double
        Dim dr As IDataReader
        Dim data As DataSet
        Dim strSql As String
        Dim params() As Object
        Dim rowRaw As DataRow

        If Not Me.IsLotsActive Then
            Me.rawMaterialsTable.Clear()

            strSql =
                "SELECT o.GoodID AS GoodID, g.Name AS GoodName, o.Qtty AS Qtty, g.PriceIn AS Price, s.Qtty AS StoreQtty " & _
                "FROM operations o, goods g, store s WHERE o.GoodID = g.ID AND o.OperType = ? AND o.Acct = ? AND " & _
                "o.GoodID = s.GoodID AND s.ObjectID = ?"
            ' Here the operation type is bound as a parameter together with the recipe number and
            ' the object ID.
            params = New Object() {CInt(TOperType.ComplexRecipeIn), productID, Me.ObjectID}
            dr = Me.dbOperations.ExecuteReader(strSql, params)

            While dr.Read
                operationQtty = CDbl(dr("Qtty"))
                storeQtty = CDbl(dr("StoreQtty"))
                ' Example: a component line of 4 with ratio 3 needs 12; IsEnoughQtty is true only
                ' when the store holds at least 12, and Amount is 12 times the goods price.
                remainingQtty = operationQtty * ratio

                rowRaw = Me.rawMaterialsTable.NewRow()
                rowRaw("RecipeID") = RecipeID
                rowRaw("ProductID") = productID
                rowRaw("MaterialName") = dr("GoodName")
                rowRaw("Quantity") = remainingQtty
                rowRaw("UnitPrice") = dr("Price")
                rowRaw("IsEnoughQtty") = (remainingQtty <= storeQtty)
                rowRaw("Amount") = remainingQtty * CDbl(dr("Price"))

                rowRaw("GoodID") = dr("GoodID")

                ' When no note exists yet for this material and recipe, a new note row holding
                ' GetPermanentNote is added to the view's table, so later refreshes find it and
                ' keep any edit made to it.
                Me.RawMaterialsNotesData.RowFilter = "GoodID = " & dr("GoodID").ToString & " AND RecipeID = " & RecipeID

                If Me.RawMaterialsNotesData.Count > 0 Then
                    rowRaw("Note") = Me.RawMaterialsNotesData(0)("Note")
                Else
                    Dim objRow As DataRow = Me.RawMaterialsNotesData.Table.NewRow()

                    objRow("RecipeID") = RecipeID
                    objRow("GoodID") = dr("GoodID")
                    objRow("Note") = Me.GetPermanentNote

                    Me.RawMaterialsNotesData.Table.Rows.Add(objRow)

                    rowRaw("Note") = objRow("Note")
                End If
                Me.rawMaterialsTable.Rows.Add(rowRaw)
            End While

            dr.Close()
        Else
            Dim hash As New Hashtable()
            Dim updateData As THelperUpdateProduction
            Dim tempQtty As Double
            Dim isEnoughQuantity As Boolean
            Dim goodID As Integer
            Dim LotName As String
            Dim lotEndDate As Date
            Dim lotOrder As String

            Me.rawMaterialsTable.Clear()

            ' Same lot order as the lot-aware FillProductionData, so the preview follows the lots
            ' the production will take.
            Select Case Me.lotWorkType
                Case Configuration.TWorkMethod.FIFO
                    lotOrder = " ORDER BY matbyobj.OperationID, s.LotOrder DESC"
                Case Configuration.TWorkMethod.Expiry
                    lotOrder = " ORDER BY matbyobj.OperationID, " & _
                    "ISNULL(l.EndDate,'2050-01-01'), l.EndDate ASC"
                Case Else
                    lotOrder = " ORDER BY matbyobj.OperationID, s.LotOrder ASC"
            End Select

            ' The ratio is formatted with the invariant culture. The LEFT JOINs keep components
            ' without stock, giving them stock 0, price 0, a one-space lot name and LotID 0.
            strSql =
                "SELECT matbyobj.GoodID, matbyobj.GoodName, matbyobj.Qtty * (" & ratio.ToString(Globalization.CultureInfo.InvariantCulture) & ") AS OperationQtty, " & _
                "matbyobj.ObjectID, ISNULL(s.Qtty, 0) AS StoreQtty, ISNULL(s.Price, 0) AS PriceIn, ISNULL(s.Lot, ' ') AS LotName, " & _
                "ISNULL(s.ID,0) AS StoreID, l.EndDate AS LotEndDate, ISNULL(l.ID, 0) as LotID " & _
                "FROM (((SELECT o.ID AS OperationID, o.OperType AS OperType, o.Acct AS Acct, o.GoodID AS GoodID, " & _
                "goods.Name AS GoodName, objects.ID AS ObjectID, o.Qtty AS Qtty " & _
                "FROM objects, goods, operations o " & _
                "WHERE goods.ID = o.GoodID AND o.OperType = " & CStr(TOperType.ComplexRecipeIn) & ") matbyobj " & _
                "LEFT JOIN store s ON (matbyobj.ObjectID = s.ObjectID AND matbyobj.GoodID = s.GoodID)) " & _
                "LEFT JOIN lots l ON s.LotID = l.ID) " & _
                "WHERE matbyobj.Acct = ? AND matbyobj.ObjectID = ? "

            ' With lot tracking configured, lots with negative store quantity are left out of the
            ' preview.
            If Config.Lot Then
                strSql &= " AND ISNULL(s.Qtty, 0) >= 0 "
            End If

            strSql &= lotOrder

            data = Me.dbOperations.ExecuteDataset(strSql, New Object() {productID, Me.ObjectID})

            For Each rowMat As DataRow In data.Tables(0).Rows
                operationQtty = CDbl(rowMat("OperationQtty"))
                goodID = CInt(rowMat("GoodID"))

                ' Only stock of the current object counts; rows from any other object are treated
                ' as having no stock and a one-space lot name.
                If Me.ObjectID = CInt(rowMat("ObjectID")) Then
                    storeQtty = CDbl(rowMat("StoreQtty"))
                    LotName = CStr(rowMat("LotName"))
                Else
                    storeQtty = 0.0
                    LotName = " "
                End If

                ' Lots without an end date get Date.MinValue as LotEndDate.
                If IsDBNull(rowMat("LotEndDate")) Then
                    lotEndDate = Date.MinValue
                Else
                    lotEndDate = CDate(rowMat("LotEndDate"))
                End If

                ' hash maps GoodID to the quantity still to be placed, as materialsHash does in
                ' FillProductionData.
                isEnoughQuantity = hash.Contains(goodID)

                If Not isEnoughQuantity Then
                    updateData.RemainingQtty = operationQtty
                    updateData.skipRemaining = False
                Else
                    updateData = CType(hash(goodID), THelperUpdateProduction)
                End If

                If Not updateData.skipRemaining Then
                    'Skip processing when a material lot has been processed and we continue processing the next lot.
                    rowRaw = Me.rawMaterialsTable.NewRow

                    'Compensated quantities for returns remains in remainingQtty to be processed on the next lot available.
                    'Not compensated ones, we return them with specific quantity in a separate row indicating Lot with one space.
                    updateData.ProductID = productID
                    updateData.MaterialName = CStr(rowMat("GoodName"))

                    If updateData.RemainingQtty > storeQtty Then
                        ' A lot with stock takes all of it; a zero-stock lot takes the whole
                        ' remainder and is flagged as not enough.
                        If storeQtty > 0 Then
                            rowRaw("Quantity") = storeQtty
                            updateData.RemainingQtty -= storeQtty
                        Else
                            rowRaw("Quantity") = updateData.RemainingQtty
                            rowRaw("IsEnoughQtty") = False
                            updateData.RemainingQtty = 0
                        End If

                        updateData.skipRemaining = False
                    Else
                        rowRaw("Quantity") = updateData.RemainingQtty
                        ' Here the remainder is reduced by the lot's stock and can fall below
                        ' zero; for example, a need of 6 against a lot of 8 leaves -2. The
                        ' shortfall pass after the loop only looks at positive remainders, so no
                        ' row is added for it.
                        updateData.RemainingQtty -= storeQtty
                        updateData.skipRemaining = True
                    End If

                    If Not isEnoughQuantity Then
                        hash.Add(goodID, updateData)
                    Else
                        hash(goodID) = updateData
                    End If

                    rowRaw("RecipeID") = RecipeID
                    rowRaw("ProductID") = productID
                    rowRaw("MaterialName") = rowMat("GoodName")
                    rowRaw("UnitPrice") = rowMat("PriceIn")
                    rowRaw("LotName") = LotName
                    rowRaw("LotEndDate") = lotEndDate
                    ' Amount is the row's quantity times the lot's store price, which is 0 for
                    ' components without a store row.
                    rowRaw("Amount") = CDbl(rowRaw("Quantity")) * CDbl(rowMat("PriceIn"))
                    rowRaw("LotID") = rowMat("LotID")
                    rowRaw("GoodID") = rowMat("GoodID")

                    ' Notes are looked up per lot ID and lot name, and created with
                    ' GetPermanentNote when missing, as in the non-lot branch.
                    Me.RawMaterialsNotesData.RowFilter = "GoodID = " & rowMat("GoodID").ToString & " AND RecipeID = " & RecipeID & _
                    " AND LotID = " & rowMat("LotID").ToString & " AND LotName = '" & rowMat("LotName").ToString.Replace("'", "''") & "'"
                    If Me.RawMaterialsNotesData.Count > 0 Then
                        rowRaw("Note") = Me.RawMaterialsNotesData(0)("Note")
                    Else
                        Dim objRow As DataRow = Me.RawMaterialsNotesData.Table.NewRow()

                        objRow("RecipeID") = RecipeID
                        objRow("LotID") = rowMat("LotID")
                        objRow("LotName") = rowMat("LotName")
                        objRow("GoodID") = rowMat("GoodID")
                        objRow("Note") = Me.GetPermanentNote

                        Me.RawMaterialsNotesData.Table.Rows.Add(objRow)

                        rowRaw("Note") = objRow("Note")
                    End If

                    Me.rawMaterialsTable.Rows.Add(rowRaw)
                End If
            Next

            ' Goods still short after all their lots get one row each, with price 0, a one-space
            ' lot name, LotID 0 and IsEnoughQtty False.
            For Each item As DictionaryEntry In hash
                updateData = CType(item.Value, THelperUpdateProduction)
                If updateData.RemainingQtty > 0 Then
                    'Add material which is missing from store but we have the quantity to output (compensate for return).
                    rowRaw = Me.rawMaterialsTable.NewRow

                    rowRaw("Quantity") = updateData.RemainingQtty
                    rowRaw("RecipeID") = RecipeID
                    rowRaw("ProductID") = CInt(updateData.ProductID)
                    rowRaw("MaterialName") = updateData.MaterialName
                    rowRaw("UnitPrice") = 0
                    rowRaw("LotName") = " "
                    rowRaw("IsEnoughQtty") = False
                    rowRaw("LotID") = 0
                    rowRaw("GoodID") = item.Key.ToString
                    Me.RawMaterialsNotesData.RowFilter = "GoodID = " & item.Key.ToString & " AND RecipeID = " & RecipeID & _
                    " AND LotID = 0" & " AND LotName = ' '"
                    If Me.RawMaterialsNotesData.Count > 0 Then
                        rowRaw("Note") = Me.RawMaterialsNotesData(0)("Note")
                    Else
                        Dim objRow As DataRow = Me.RawMaterialsNotesData.Table.NewRow()

                        objRow("RecipeID") = RecipeID
                        objRow("LotID") = 0
                        objRow("LotName") = " "
                        objRow("GoodID") = item.Key.ToString
                        objRow("Note") = Me.GetPermanentNote

                        Me.RawMaterialsNotesData.Table.Rows.Add(objRow)

                        rowRaw("Note") = objRow("Note")
                    End If
                    Me.rawMaterialsTable.Rows.Add(rowRaw)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns a recipe's raw-material cost into incoming prices for its products. The cost is the
    ''' sum of Amount over rawMaterialsTable rows for the row's RecipeNumber, or 0 when there are
    ''' none. A single product gets cost divided by quantity; several products share it in
    ''' proportion to their sales value, Quantity times PriceOut. Example: cost 120, A is 2 at 30
    ''' and B is 4 at 15, for a total value of 120. A gets 30/120×120 = 30 and B gets 15, and 2×30 +
    ''' 4×15 gives back 120.
    ''' </summary>
    Public Sub CalculateProductsPriceIn(ByVal rowIndex As Integer)
        Dim productQtty, priceOutTotal, QtyOut, PriceOut, Amount, priceIn As Double
        Dim rowToProcess, usedNote As Integer
        Dim productID As Integer = CInt(Me.OperationTable.Rows(rowIndex)("RecipeNumber"))
        Dim recipeID As Integer = CInt(Me.OperationTable.Rows(rowIndex)("RecipeID"))
        Dim returnValue As Object = Me.rawMaterialsTable.Compute _
            ("SUM(Amount)", "ProductID = " & productID)

        If IsDBNull(returnValue) Then
            returnValue = 0
        End If

        ' Val turns the computed sum into a Double after a missing sum has been replaced by 0.
        priceIn = Val(returnValue)

        productQtty = 0
        priceOutTotal = 0
        rowToProcess = 0
        usedNote = 0

        ' First pass: counts the rows that share both RecipeNumber and RecipeID with the edited
        ' row and sums their Quantity times PriceOut.
        For Each row As DataRow In Me.OperationTable.Rows
            QtyOut = CDbl(row("Quantity"))
            PriceOut = CDbl(row("PriceOut"))

            If productID = CInt(row("RecipeNumber")) AndAlso _
                recipeID = CInt(row("RecipeID")) Then
                priceOutTotal += QtyOut * PriceOut
                rowToProcess += 1
            End If
        Next

        For Each row As DataRow In Me.OperationTable.Rows
            PriceOut = CDbl(row("PriceOut"))
            QtyOut = CDbl(row("Quantity"))

            If productID = CInt(row("RecipeNumber")) AndAlso _
                recipeID = CInt(row("RecipeID")) Then

                ' With one matching row, the whole cost is divided by that row's quantity.
                If rowToProcess = 1 Then
                    ' Rounding to the configured price decimal places happens only when the
                    ' process command-line arguments contain "roundup" in any letter case.
                    If Command.ToLowerInvariant.Contains("roundup") Then
                        row("PriceIn") = MIRound(priceIn / QtyOut, Me.priceDecimalPlaces)
                    Else
                        row("PriceIn") = (priceIn / QtyOut)
                    End If
                ElseIf priceOutTotal <> 0 Then
                    If Command.ToLowerInvariant.Contains("roundup") Then
                        row("PriceIn") = MIRound((PriceOut / priceOutTotal) * priceIn, Me.priceDecimalPlaces)
                    Else
                        row("PriceIn") = (PriceOut / priceOutTotal) * priceIn
                    End If
                Else
                    ' With several products and a total sales value of zero, every matching row
                    ' gets PriceIn 0.
                    row("PriceIn") = 0
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A row counts as locked when it belongs to a recipe, that is, when its RecipeID is not 0; any
    ''' error reading the row, such as an index out of range or a value that cannot convert, yields
    ''' False.
    ''' </summary>
    Public Function IsRowLocked(ByVal rowIndex As Integer) As Boolean
        Dim rowLock As Boolean

        Try
            rowLock = CInt(Me.OperationTable.Rows(rowIndex)("RecipeID")) <> 0
        Catch
            Return False
        End Try
        Return rowLock
    End Function

#End Region

#End Region

End Class
End Namespace
