Imports System.Windows.Forms
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' Recipes, production, cost recalculation and revaluation on the warehouse database (MariaDB), through the classes
''' the recipe form, the production form and the price menus drive: a cake made of 0.5 flour (2.00) and 0.25 sugar
''' (3.00), with 10 flour and 5 sugar in a location of its own.
''' </summary>
Public Class ProductionTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh number for each test; xUnit builds a new instance for every test method, so each
    ''' test gets its own key, and the codes "O", "F", "S" and "C" followed by it keep its location
    ''' and goods apart from those of other tests in the same database.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>
    ''' Each test gets its own connection, and Dispose closes it only after all cleanup queries have
    ''' run.
    ''' </summary>
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    ''' <summary>
    ''' Tests change WorkMethod, WarningSaveChanges, AutoProduceMode or ObjectID on this object
    ''' before they build the class under test, because that class receives this same configuration
    ''' in its constructor.
    ''' </summary>
    Private ReadOnly m_Config As Configuration
    Private ReadOnly m_UserID As Integer
    Private ReadOnly m_LocationID As Integer
    Private ReadOnly m_FlourID As Integer
    Private ReadOnly m_SugarID As Integer
    Private ReadOnly m_CakeID As Integer

    ''' <summary>
    ''' Order matters here: the user must exist before the configuration can name it, and the
    ''' location before the goods, because AddGood writes a store row for m_LocationID.
    ''' </summary>
    Public Sub New()
        m_UserID = TestData.AddUser(m_Database, m_Key)
        m_Config = New Configuration() With {.ActiveUserID = m_UserID}
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name) VALUES (?, ?)", "O" & m_Key, "Bakery " & m_Key)
        ' The insert does not hand back the new ID, so it is read back by the location's unique
        ' code.
        m_LocationID = CInt(m_Database.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O" & m_Key))
        ' Flour is bought at 2.00 with 10 in stock, and sugar at 3.00 with 5. The cake has a sale
        ' price of 20.00 but no purchase price and no stock, so any cost it later shows comes only
        ' from a recipe, a production or a recalculation.
        m_FlourID = AddGood("F", "Flour", 2.0, 0, 10)
        m_SugarID = AddGood("S", "Sugar", 3.0, 0, 5)
        m_CakeID = AddGood("C", "Cake", 0, 20.0, 0)
    End Sub

    ''' <summary>A good of its own (code prefix &amp; key) at the purchase and sale price, with qtty in the location.</summary>
    Private Function AddGood(ByVal prefix As String, ByVal name As String, ByVal priceIn As Double, ByVal priceOut As Double, ByVal qtty As Double) As Integer
        ' Name and Name2 both get the same name, and the sale price goes into PriceOut2. That
        ' matters in CustomProduction_ItemByBarcode, where flour's PriceOut2 stays 0 while the
        ' test sets PriceOut1.
        m_Database.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, Measure1, PriceIn, PriceOut2) VALUES (?, ?, ?, ?, ?, ?)",
                                   prefix & m_Key, name, name, "kg", priceIn, priceOut)
        ' Read back by the code just inserted; the key makes that code unique.
        Dim id As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM goods WHERE Code = ?", prefix & m_Key))
        ' Every good has its store row in every location, the cake one of 0.
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", m_LocationID, id, qtty, priceIn)
        Return id
    End Function

    ''' <summary>
    ''' Removes everything the tests wrote. The operations of the three goods are read for their
    ''' Acct numbers before those operations are deleted; then come store, goods and the location,
    ''' then the rows TestData added under the key, and the connection is closed last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The three IDs fill the three ? placeholders of each IN (?, ?, ?) query below.
        Dim goods As Object() = {m_FlourID, m_SugarID, m_CakeID}
        ' The document numbers the recipe and the production reserved go with their rows.
        For Each document As DataRow In m_Database.ExecuteDataset("SELECT DISTINCT Acct FROM operations WHERE GoodID IN (?, ?, ?)", goods).Tables(0).Rows
            ' Each document number is tried with both prefixes, RI for a recipe and PI for a
            ' production. Whichever row does not exist simply deletes nothing; for example, Acct 7
            ' clears "RI7" and "PI7".
            m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct IN (?, ?)", "RI" & CStr(document("Acct")), "PI" & CStr(document("Acct")))
        Next
        ' This also covers rows the tests inserted by hand with ObjectID 1, such as recipe lines
        ' and the Integer.MaxValue recipe, because it selects by GoodID, not by location.
        m_Database.ExecuteNonQuery("DELETE FROM operations WHERE GoodID IN (?, ?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM store WHERE GoodID IN (?, ?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM goods WHERE ID IN (?, ?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE Code = ?", "O" & m_Key)
        TestData.Remove(m_Database, m_Key)
        m_Database.Dispose()
    End Sub

    ''' <summary>Saves the cake's recipe as the recipe form does (materials table, Validate, Save).</summary>
    Private Sub SaveCakeRecipe()
        ' CakeRecipe has already asserted Validate, so a False here can only come from Save
        ' itself.
        Assert.True(CakeRecipe().Save())
    End Sub

    ''' <summary>The cake's recipe as the recipe form fills it (materials table), validated.</summary>
    Private Function CakeRecipe() As Recipe
        ' RecipeGoods is loaded and positioned on the cake, and its current Good becomes the
        ' recipe's product, the same path the form follows when a product is picked.
        Dim recipe As New Recipe(m_Database, m_Config)
        recipe.RecipeGoods.Load()
        recipe.RecipeGoods.Find(m_CakeID)
        recipe.ProductGood = recipe.RecipeGoods.Good
        ' The table has to be initialised before NewRow can give rows with the ID, Name, Ratio,
        ' Quantity and PriceIn columns.
        recipe.InitRawMaterialsTable()
        ' Each entry is {good ID, name, quantity per cake, purchase price}.
        For Each material As Object() In {New Object() {m_FlourID, "Flour", 0.5, 2.0}, New Object() {m_SugarID, "Sugar", 0.25, 3.0}}
            Dim row As DataRow = recipe.RawMaterialsTable.NewRow()
            row("ID") = material(0)
            row("Name") = material(1)
            row("Ratio") = 1
            row("Quantity") = material(2)
            row("PriceIn") = material(3)
            recipe.RawMaterialsTable.Rows.Add(row)
        Next
        ' The cost of one cake is 1.00 + 0.75 = 1.75; the tests later expect this figure as the
        ' cake's purchase price.
        recipe.RawMaterialsCost = 0.5 * 2.0 + 0.25 * 3.0
        ' Validate runs before the recipe is returned. Callers that then clear the materials or
        ' exhaust the numbering reach Save with a recipe that had already passed validation.
        Assert.True(recipe.Validate())
        Return recipe
    End Function

    ''' <summary>Produces qtty cakes in the location as the production form does (a product row, Validate, Save).</summary>
    Private Function ProduceCakes(ByVal qtty As Double) As ProductionStandard
        ' The same connection is passed for both database parameters.
        Dim production As New ProductionStandard(m_Database, m_Database, m_Config)
        production.ObjectID = m_LocationID
        production.OperatorID = m_UserID
        production.DocDate = Date.Today
        ' Only the product row is added. IsRecipe = True leaves it to the production to expand the
        ' stored recipe into material rows, and the caller runs Validate and Save.
        production.AddOperationRow(New OperationData With {.GoodID = m_CakeID, .Name = "Cake", .Quantity = qtty, .PriceOut = 20.0, .IsRecipe = True})
        Return production
    End Function

    Private Function StoreQtty(ByVal goodID As Integer) As Double
        ' This relies on the store row AddGood wrote: with no matching row, SUM gives NULL, and
        ' CDbl throws on it.
        Return CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ?", m_LocationID, goodID))
    End Function

    Private Function PriceIn(ByVal goodID As Integer) As Double
        ' This reads the goods card's price, not the price on the store row; several tests check
        ' the two separately.
        Return CDbl(m_Database.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", goodID))
    End Function

    <Fact>
    Public Sub Recipe_OfTwoMaterials_Produced_TakesTheMaterialsOutAndPutsTheProductIn()
        SaveCakeRecipe()
        Dim production As ProductionStandard = ProduceCakes(4)

        Assert.True(production.Validate())
        Assert.True(production.Save())

        ' For 4 cakes, flour drops by 4 x 0.5 = 2 (10 to 8), sugar by 4 x 0.25 = 1 (5 to 4), and
        ' cake rises from 0 to 4.
        Assert.Equal(8.0, StoreQtty(m_FlourID), 6)
        Assert.Equal(4.0, StoreQtty(m_SugarID), 6)
        Assert.Equal(4.0, StoreQtty(m_CakeID), 6)
        ' The materials leave as the production (sign -1), the cake enters at their cost: 0.5 x 2.00 + 0.25 x 3.00.
        Dim rows As DataTable = m_Database.ExecuteDataset("SELECT GoodID, OperType, Sign, Qtty, PriceIn FROM operations WHERE ObjectID = ? ORDER BY Sign, GoodID", m_LocationID).Tables(0)
        ' Exactly one operation per good: two material rows and one product row, with no extra
        ' rows for the recipe's own lines.
        Assert.Equal(3, rows.Rows.Count)
        Assert.Equal(New Object() {m_FlourID, CInt(TOperType.Production), -1, 2.0}, New Object() {CInt(rows.Rows(0)("GoodID")), CInt(rows.Rows(0)("OperType")), CInt(rows.Rows(0)("Sign")), CDbl(rows.Rows(0)("Qtty"))})
        Assert.Equal(New Object() {m_SugarID, CInt(TOperType.Production), -1, 1.0}, New Object() {CInt(rows.Rows(1)("GoodID")), CInt(rows.Rows(1)("OperType")), CInt(rows.Rows(1)("Sign")), CDbl(rows.Rows(1)("Qtty"))})
        Assert.Equal(New Object() {m_CakeID, CInt(TOperType.ProductionOut), 1, 4.0}, New Object() {CInt(rows.Rows(2)("GoodID")), CInt(rows.Rows(2)("OperType")), CInt(rows.Rows(2)("Sign")), CDbl(rows.Rows(2)("Qtty"))})
        ' The product row carries the cost of one cake worked out from the recipe, not the sale
        ' price of 20.00.
        Assert.Equal(1.75, CDbl(rows.Rows(2)("PriceIn")), 6)
        Assert.Equal(1.75, PriceIn(m_CakeID), 6)
        ' The cake's stock has its price.
        Assert.Equal(1.75, CDbl(m_Database.ExecuteScalar("SELECT Price FROM store WHERE GoodID = ?", m_CakeID)), 6)
    End Sub

    <Fact>
    Public Sub Production_UnderFIFOWithoutLots_PricesTheProductsStock()
        ' Under FIFO the product's stock has to be priced as well, and this test checks that case
        ' with a material price that has changed since the recipe was saved.
        m_Config.WorkMethod = Configuration.TWorkMethod.FIFO
        ' The cake's stock row has a number of its own, not the cake's.
        m_Database.ExecuteNonQuery("UPDATE store SET ID = ? WHERE GoodID = ?", -m_CakeID, m_CakeID)
        SaveCakeRecipe()
        ' The flour costs more by the time the cakes are made: 0.5 x 4.00 + 0.25 x 3.00.
        m_Database.ExecuteNonQuery("UPDATE goods SET PriceIn = ? WHERE ID = ?", 4.0, m_FlourID)
        Dim production As ProductionStandard = ProduceCakes(4)

        Assert.True(production.Validate())
        Assert.True(production.Save())

        Assert.Equal(2.75, PriceIn(m_CakeID), 6)
        Assert.Equal(2.75, CDbl(m_Database.ExecuteScalar("SELECT Price FROM store WHERE GoodID = ?", m_CakeID)), 6)
    End Sub

    <Fact>
    Public Sub ComplexRecipe_ProducedForHalfItsQuantity_UnderACommaDecimalCulture_IsAccepted()
        ' A complex recipe as the complex recipe form stores it: 1 flour gives 2 cakes.
        For Each line As Object() In {New Object() {TOperType.ComplexRecipeIn, m_FlourID, 1.0}, New Object() {TOperType.ComplexRecipeOut, m_CakeID, 2.0}}
            m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, Note, UserID) VALUES (?, ?, ?, 1, 1, ?, ?, 0, 0, 0, ?, ?)",
                                       CInt(line(0)), m_Key, line(1), m_UserID, line(2), "Cakes " & m_Key, m_UserID)
        Next
        Dim production As New ProductionComplex(m_Database, m_Database, m_Config)
        production.ObjectID = m_LocationID
        production.OperatorID = m_UserID
        production.DocDate = Date.Today
        ' RecipeNumber points to the rows above. With ProductQuantity 2 and Quantity 1, half of
        ' the recipe's output is asked for, so half of its 1 flour should be used.
        production.AddOperationRow(New ProductionComplexOperationData With {.GoodID = m_CakeID, .Name = "Cake", .Quantity = 1, .PriceOut = 20.0,
                                                                            .IsRecipe = True, .RecipeNumber = m_Key, .ProductQuantity = 2, .RecipeID = 1})
        ' The current culture is saved and then switched to bg-BG, whose decimal separator is a
        ' comma, so that Validate's handling of the fractional quantity 0.5 is exercised under
        ' that culture. The Finally restores the culture even if the assertion fails, so later
        ' tests on this thread are unaffected.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim messages As New List(Of String)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("bg-BG")
        Try
            Using DocumentsTestData.CloseMessages(messages)
                ' Any messages shown while validating are collected, and they become the failure
                ' text, so a refusal shows its reason.
                Assert.True(production.Validate(), String.Join(" | ", messages))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.True(production.Save())
        ' Flour: 10 - 1 x 0.5 = 9.5. Cake: 0 + 1.
        Assert.Equal(9.5, StoreQtty(m_FlourID), 6)
        Assert.Equal(1.0, StoreQtty(m_CakeID), 6)
    End Sub

    <Fact>
    Public Sub Recipe_WhenNoNewNumberCanBeReserved_IsNotSaved()
        ' The last recipe number is the largest a number can be, so there is no next one.
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, UserID) VALUES (?, ?, ?, 1, 1, ?, 1, 0, ?)",
                                   CInt(TOperType.RecipeIn), Integer.MaxValue, m_FlourID, m_UserID, m_UserID)
        ' The recipe has already passed Validate, so the refusal has to come from Save when it
        ' tries to reserve a number.
        Dim recipe As Recipe = CakeRecipe()
        Dim messages As New List(Of String)

        Using DocumentsTestData.CloseMessages(messages)
            Assert.False(recipe.Save())
        End Using

        ' No product row for the cake may be left behind, so a failed reservation writes nothing
        ' at all.
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE GoodID = ? AND OperType = ?", m_CakeID, CInt(TOperType.RecipeOut))))
    End Sub

    <Fact>
    Public Sub Recipe_SavedWithAllItsMaterialsRemoved_IsDeletedOnYes()
        SaveCakeRecipe()
        Dim recipe As Recipe = CakeRecipe()
        Dim cake As TGood = recipe.ProductGood
        ' The number of the stored recipe, read from its RecipeOut row, makes Save treat this as
        ' the existing recipe rather than a new one.
        cake.RecipeAcct = CInt(m_Database.ExecuteScalar("SELECT Acct FROM operations WHERE GoodID = ? AND OperType = ?", m_CakeID, CInt(TOperType.RecipeOut)))
        recipe.ProductGood = cake
        ' The materials are cleared after CakeRecipe's Validate, so Save is reached with an empty
        ' list, and the answer "Yes" accepts deleting the recipe.
        recipe.RawMaterialsTable.Clear()
        Dim messages As New List(Of String)

        Using DocumentsTestData.Answer("Yes", messages)
            Assert.True(recipe.Save())
        End Using

        ' Both the product line and the flour line of the stored recipe must be gone. Sugar is not
        ' counted here.
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE GoodID IN (?, ?)", m_CakeID, m_FlourID)))
    End Sub

    <Fact>
    Public Sub RecipeForm_SaveAnsweredNo_LeavesTheStoredRecipe()
        SaveCakeRecipe()
        ' With this warning on, saving asks for confirmation, and the test answers that question
        ' with No.
        m_Config.WarningSaveChanges = True
        ' The form is handed the cake as a good loaded from the goods list, the way it is opened
        ' from outside, so it shows the cake's stored recipe.
        Dim goods As New Nomenclatures.Goods(m_Database, m_Database, m_Config)
        goods.Load()
        goods.Find(m_CakeID)
        Dim messages As New List(Of String)
        Using form As New RecipeForm(m_Database, m_Database, m_Config)
            form.SetExternalItem(goods.Good)
            form.Show()
            ' The cake's recipe opens; its flour made 1, Save, and No to "Save operation".
            CType(Find(Of DataGridView)(form, "dgView").DataSource, DataTable).Select("ID = " & m_FlourID)(0)("Quantity") = 1.0
            Using DocumentsTestData.Answer("No", messages)
                Find(Of Button)(form, "btnSave").PerformClick()
            End Using
        End Using

        ' Only the "Save operation" question appears, and after No the database still holds 0.5
        ' flour per cake.
        Assert.Contains("Save operation", Assert.Single(messages))
        Assert.Equal(0.5, CDbl(m_Database.ExecuteScalar("SELECT Qtty FROM operations WHERE GoodID = ? AND OperType = ?", m_FlourID, CInt(TOperType.RecipeIn))), 6)
    End Sub

    <Fact>
    Public Sub RecipeForm_ProductTypedAfterApply_IsTakenByWhatIsTyped()
        SaveCakeRecipe()
        Dim messages As New List(Of String)
        ' One answering timer covers the whole form session, so the question raised by Apply is
        ' answered Yes and recorded in messages.
        Using form As New RecipeForm(m_Database, m_Database, m_Config), answers As Timer = DocumentsTestData.Answer("Yes", messages)
            form.Show()
            Dim product As TextBox = Find(Of TextBox)(form, "tbGood")
            Dim grid As DataGridView = Find(Of DataGridView)(form, "dgView")
            ' The cake by its code, into the grid (its recipe opens), Apply and Yes; then the sugar by its code, into the grid.
            For Each code As String In {"C" & m_Key, "S" & m_Key}
                ' Focus is moved into the box and then to the grid, so the form handles the typed
                ' code as it would when the user leaves the box.
                product.Focus()
                product.Text = code
                grid.Focus()
                If code.StartsWith("C") Then Find(Of Button)(form, "btnApply").PerformClick()
            Next
            ' Only Apply asks the question; typing the sugar's code afterwards raises no further
            ' message.
            Assert.Contains("Save operation", Assert.Single(messages))
            ' The box shows the name of the good found by the code last typed, sugar, rather than
            ' staying on the cake whose recipe was applied.
            Assert.Equal("Sugar", product.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Production_ValidatedTwice_MakesOnlyTheMissingSugar()
        SaveCakeRecipe()
        ' Sugar is made of 1 flour, 0.5 of it is in stock, and a production may make what is missing.
        m_Database.ExecuteNonQuery("UPDATE goods SET IsRecipe = -1 WHERE ID = ?", m_SugarID)
        ' Half the 1 sugar needed for 4 cakes is in stock.
        m_Database.ExecuteNonQuery("UPDATE store SET Qtty = 0.5 WHERE GoodID = ?", m_SugarID)
        ' Both lines have Qtty 1 under Acct m_Key, so 1 flour makes 1 sugar.
        For Each line As Object() In {New Object() {TOperType.RecipeIn, m_FlourID}, New Object() {TOperType.RecipeOut, m_SugarID}}
            m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, UserID) VALUES (?, ?, ?, 1, 1, ?, 1, 0, ?)",
                                       CInt(line(0)), m_Key, line(1), m_UserID, m_UserID)
        Next
        m_Config.AutoProduceMode = 1
        Dim production As ProductionStandard = ProduceCakes(4)

        ' Validated, then validated again, as after the user changed a row back.
        Assert.True(production.Validate())
        ' A second Validate must not plan the missing sugar again. If each Validate added 0.5
        ' sugar made from 0.5 flour, flour would end at 7.0 and sugar at 0.5, not 7.5 and 0.
        Assert.True(production.Validate())
        Assert.True(production.Save())

        ' 4 cakes take 2 flour and 1 sugar, the missing 0.5 sugar made of 0.5 flour.
        Assert.Equal(7.5, StoreQtty(m_FlourID), 6)
        Assert.Equal(0.0, StoreQtty(m_SugarID), 6)
        Assert.Equal(4.0, StoreQtty(m_CakeID), 6)
    End Sub

    <Fact>
    Public Sub Production_WithTooFewMaterials_IsRefusedAndMovesNothing()
        SaveCakeRecipe()
        ' 30 cakes need 15 flour, with 10 in stock, and 7.5 sugar, with 5 in stock.
        Dim production As ProductionStandard = ProduceCakes(30)

        Assert.False(production.Validate())
        Assert.Equal(10.0, StoreQtty(m_FlourID), 6)
        ' A refused validation writes no operation at all in the location.
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE ObjectID = ?", m_LocationID)))
    End Sub

    <Fact>
    Public Sub RecalculatedRecipeCost_FollowsTheMaterialsPrice()
        SaveCakeRecipe()
        ' Saving the recipe already sets the cake's purchase price to the recipe cost.
        Assert.Equal(1.75, PriceIn(m_CakeID), 6)
        m_Database.ExecuteNonQuery("UPDATE goods SET PriceIn = ? WHERE ID = ?", 4.0, m_FlourID)

        Call New RecalculatePriceIn(m_Database, m_Config).RecalculateRecipes(Nothing)

        ' 0.5 x 4.00 + 0.25 x 3.00
        Assert.Equal(2.75, PriceIn(m_CakeID), 6)
    End Sub

    <Fact>
    Public Sub RecalculatedComplexProductionCost_OfADocumentWithoutMaterials_IsZero()
        ' A complex production of 2 cakes at 5.00 that took no materials in.
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, SrcDocID, UserID) VALUES (?, ?, ?, 1, ?, ?, 2, 1, 5, 0, ?, ?)",
                                   CInt(TOperType.ComplexProductionOut), m_Key, m_CakeID, m_LocationID, m_UserID, m_Key, m_UserID)

        Call New RecalculatePriceIn(m_Database, m_Config).RecalculateComplexProductionCost()

        ' With no materials, the recalculated cost is 0, not the 5.00 the row carried before.
        Assert.Equal(0.0, CDbl(m_Database.ExecuteScalar("SELECT PriceIn FROM operations WHERE GoodID = ?", m_CakeID)), 6)
    End Sub

    <Fact>
    Public Sub RecalculatedComplexProductionCost_OfTwoOutputs_PricesEachGoodByItsOwnShare()
        ' 25 flour at 2.00 made 1 cake (sold at 20.00) and 1 sugar (sold at 5.00): 50.00 shared 20 : 5.
        m_Database.ExecuteNonQuery("UPDATE goods SET PriceOut2 = 5 WHERE ID = ?", m_SugarID)
        ' Each line is {type, good, quantity, PriceIn, PriceOut}. All three rows share SrcDocID
        ' m_Key, which ties them into one document.
        For Each line As Object() In {New Object() {TOperType.ComplexProduction, m_FlourID, 25.0, 2.0, 0.0},
                                      New Object() {TOperType.ComplexProductionOut, m_CakeID, 1.0, 0.0, 20.0},
                                      New Object() {TOperType.ComplexProductionOut, m_SugarID, 1.0, 0.0, 5.0}}
            m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, SrcDocID, UserID) VALUES (?, ?, ?, 1, ?, ?, ?, 1, ?, ?, ?, ?)",
                                       CInt(line(0)), m_Key, line(1), m_LocationID, m_UserID, line(2), line(3), line(4), m_Key, m_UserID)
        Next

        Call New RecalculatePriceIn(m_Database, m_Config).RecalculateComplexProductionCost()

        ' The cost 25 x 2.00 = 50.00 is split by sale value, 20 : 5 out of 25: the cake gets 50 x
        ' 20/25 = 40.00 and the sugar 50 x 5/25 = 10.00, for one of each.
        Assert.Equal(40.0, PriceIn(m_CakeID), 6)
        Assert.Equal(10.0, PriceIn(m_SugarID), 6)
    End Sub

    <Fact>
    Public Sub CreditNoteDifference_OnADatabaseThatCannotBeReached_IsAnErrorNotZero()
        ' The server and credentials are the same as the other tests use, but the database name
        ' "missing" followed by the key does not exist, so any query on this connection fails.
        Using unreachable As New Data.Database(TestData.Setting("TELBEBEX_DB_HOST", "127.0.0.1"), TestData.Setting("TELBEBEX_DB_USER", "telbebex"),
                                               TestData.Setting("TELBEBEX_DB_PASSWORD", "telbebex"), "missing" & m_Key, Data.Database.DatabaseTypes.MySQL)
            Dim recalculation As New RecalculatePriceIn(unreachable, m_Config)
            ' The failure must come out as DatabaseConnectionException, not as a difference of 0.
            Assert.Throws(Of DatabaseConnectionException)(Function() recalculation.GetCreditNoteAmountDifference(Date.Today, "CN" & m_Key, Date.Today, "I" & m_Key))
        End Using
    End Sub

    <Fact>
    Public Sub Revaluation_FromTheProductionMenu_RaisesThePurchasePriceOfTheGoodsAndTheirStock()
        ' This uses the main window's own configuration and connections, not m_Database, so the
        ' change arrives through the menu path.
        Dim config As Configuration = TestData.MainWindowConfig(m_UserID)
        Dim messages As New List(Of String)
        Using main As New MainForm(config)
            Assert.True(main.OpenDatabases())
            ' Production > Revaluation...: the purchase price from itself, 10 percent up, OK.
            Using dialog As Timer = DocumentsTestData.WhenShown(Of RevaluationForm)(
                Sub(form)
                    DocumentsTestData.Find(Of ComboBox)(form, "cmbTargetPrice").SelectedItem = "PriceIn"
                    DocumentsTestData.Find(Of ComboBox)(form, "cmbSourcePrice").SelectedItem = "PriceIn"
                    DocumentsTestData.Find(Of ComboBox)(form, "cmbRevaluation").SelectedItem = TRevaluation.MarkupPercent.ToString()
                    DocumentsTestData.Find(Of TextBox)(form, "tbValue").Text = "10"
                    DocumentsTestData.Find(Of Button)(form, "btnOK").PerformClick()
                End Sub, messages)
                ' The menu text includes the & that marks the access key.
                Dim production As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Production")
                production.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "Revaluation...").PerformClick()
            End Using
        End Using

        ' A 10 percent markup on the purchase price itself: flour 2.00 x 1.10 = 2.20, on both the
        ' goods card and the store row, and sugar 3.00 x 1.10 = 3.30.
        Assert.Equal(2.2, PriceIn(m_FlourID), 6)
        Assert.Equal(2.2, CDbl(m_Database.ExecuteScalar("SELECT Price FROM store WHERE GoodID = ?", m_FlourID)), 6)
        Assert.Equal(3.3, PriceIn(m_SugarID), 6)
        ' The revaluation shows exactly one message.
        Assert.Single(messages)
    End Sub

    <Fact>
    Public Sub Revaluation_WithAnEmptyValue_IsAnsweredWithAMessageAndChangesNothing()
        Dim messages As New List(Of String)
        Using main As MainForm = TestData.OpenMainWindow(m_UserID)
            ' Production > Revaluation..., OK with the Value box empty: a message, the dialog stays open; Cancel.
            Using dialog As Timer = DocumentsTestData.WhenShown(Of RevaluationForm)(
                Sub(form)
                    DocumentsTestData.Find(Of Button)(form, "btnOK").PerformClick()
                    DocumentsTestData.Find(Of Button)(form, "btnCancel").PerformClick()
                End Sub, messages), boxes As Timer = DocumentsTestData.CloseMessages(messages)
                Dim production As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Production")
                production.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "Revaluation...").PerformClick()
            End Using
        End Using

        ' The only message is the number check, and flour keeps its 2.00 because Cancel closed the
        ' dialog without revaluing.
        Assert.Contains("Value is not a number.", Assert.Single(messages))
        Assert.Equal(2.0, PriceIn(m_FlourID), 6)
    End Sub

    <Fact>
    Public Sub CustomProduction_EnterAfterAQuantity_MovesToANewLineForTheNextItem()
        ' The production form works on the test's own location.
        m_Config.ObjectID = m_LocationID
        Using form As New ProductionCustomForm(m_Database, m_Database, m_Config)
            form.Show()
            Dim materials As Controls.MIDataGridViewOperations = Find(Of Controls.MIDataGridViewOperations)(form, "dgMaterials")
            For Each material As Object() In {New Object() {"F" & m_Key, "2"}, New Object() {"S" & m_Key, "1"}}
                ' The item's code, Enter; its quantity, Enter: the next item goes on a new line.
                materials.CurrentCell = materials.Rows(materials.RowCount - 1).Cells("ItemName")
                materials.BeginEdit(False)
                materials.EditingControl.Text = CStr(material(0))
                materials.ProcessDgvDialogKey(Keys.Enter)
                ' Enter after a code must move to the Quantity cell of the same row, not to the
                ' next row.
                Assert.Equal("Quantity", materials.CurrentCell.OwningColumn.Name)
                materials.BeginEdit(False)
                materials.EditingControl.Text = CStr(material(1))
                materials.ProcessDgvDialogKey(Keys.Enter)
            Next
            ' Two filled rows plus the empty one give three rows, with the cursor on the empty row
            ' at index 2.
            Assert.Equal(3, materials.RowCount)
            Assert.Equal(2, materials.CurrentCell.RowIndex)
        End Using
    End Sub

    <Fact>
    Public Sub CustomProduction_ItemByBarcode_TakesTheItemsSalePrice()
        m_Config.ObjectID = m_LocationID
        ' The flour's third barcode and its sale price in the location's price group (the first).
        m_Database.ExecuteNonQuery("UPDATE goods SET BarCode3 = ?, PriceOut1 = ? WHERE ID = ?", "380" & m_Key, 2.5, m_FlourID)
        Using form As New ProductionCustomForm(m_Database, m_Database, m_Config)
            form.Show()
            Dim materials As Controls.MIDataGridViewOperations = Find(Of Controls.MIDataGridViewOperations)(form, "dgMaterials")
            materials.CurrentCell = materials.Rows(0).Cells("ItemName")
            materials.BeginEdit(False)
            ' The barcode is typed into the name cell, where codes are also entered.
            materials.EditingControl.Text = "380" & m_Key
            materials.ProcessDgvDialogKey(Keys.Enter)
            Dim row As DataRowView = CType(materials.Rows(0).DataBoundItem, DataRowView)
            Assert.Equal(m_FlourID, CInt(row("ItemID")))
            ' The row takes PriceOut1's 2.50 for flour.
            Assert.Equal(2.5, CDbl(row("PriceOut")), 6)
        End Using
    End Sub

End Class
