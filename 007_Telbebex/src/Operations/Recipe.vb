' Builds and stores recipes: a product good paired with the raw materials it is made from, saved
' as operation rows that share one Acct number. Each raw material becomes a RecipeIn row and the
' product becomes a single RecipeOut row with quantity 1. RawMaterialsTable holds the rows being
' edited, and LoadRecipe reads an existing recipe back from the database. Validate must succeed
' right before every Save, because Save refuses to run without it and clears the flag when it
' ends. New Acct numbers come from GetNextAcct, which reserves "RI" plus the number in nextacct,
' and CheckForRecursion follows recipe chains through the database.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources

Namespace Operations

    Public Class Recipe

        ''' <summary>
        ''' Runs every query and every transaction in this class, and is also handed to the Goods
        ''' instance.
        ''' </summary>
        Private dbApplication As Data.Database
        ''' <summary>
        ''' Supplies the active user ID, the advanced-logging switch and the Lot flag that Save
        ''' reads.
        ''' </summary>
        Private m_Config As Setup.Configuration

        ''' <summary>
        ''' Only Validate sets this to True, and Save clears it in its Finally block whether it
        ''' succeeds or fails.
        ''' </summary>
        Private m_Validated As Boolean             'Флаг - была ли выполнена проверка данных на корректность перед сохранением

        Public Sub New(ByVal dbApp As Data.Database, ByVal currentConfig As Setup.Configuration)

            dbApplication = dbApp
            m_Config = currentConfig
            ' The same database object is passed as both of the first two arguments of Goods.
            RecipeGoods = New Nomenclatures.Goods(dbApp, dbApp, m_Config)
        End Sub

        Public Sub Dispose()

            ' RawMaterialsTable stays Nothing until InitRawMaterialsTable has run, so the check
            ' lets Dispose be called on an instance that never built a table.
            If Not RawMaterialsTable Is Nothing Then
                DataDispose(RawMaterialsTable)
            End If
        End Sub

        ''' <summary>
        ''' The recipe's product. Save uses its ID and its RecipeAcct, which is the Acct of an
        ''' existing recipe, or 0 or less when no recipe exists yet.
        ''' </summary>
        Public Property ProductGood As TGood

        ''' <summary>
        ''' Save reads its ID, Quantity, Ratio, PriceIn and PriceOut columns. The remaining columns
        ''' are only defined and given defaults here.
        ''' </summary>
        Public Property RawMaterialsTable As DataTable

        Public Property RecipeGoods As Goods

        Public Property InvalidMessage As String

        ''' <summary>
        ''' Save never computes this value. The caller must fill it first, because Save writes it as
        ''' the product's PriceIn when the product has no quantity in operations.
        ''' </summary>
        Public Property RawMaterialsCost As Double

        Public Sub InitRawMaterialsTable()

            ' Each call builds a new table and discards any rows that were loaded or edited
            ' before.
            RawMaterialsTable = New DataTable("Style")
            RawMaterialsTable.Columns.Clear()
            ' RowNumber is read-only and numbered by the table itself, starting at 1 and counting
            ' up by 1 for each added row.
            Dim n As DataColumn = New DataColumn("RowNumber", GetType(System.Int32))
            n.AutoIncrement = True
            n.AutoIncrementSeed = 1
            n.AutoIncrementStep = 1
            n.ReadOnly = True
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("ID", GetType(System.Int32))
            n.DefaultValue = 0
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("Name", GetType(String))
            n.DefaultValue = " "
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("OriginalGoodName", GetType(String))
            n.DefaultValue = " "
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("Measure", GetType(String))
            ' New rows show the localized name of the default measure until a good's own measure
            ' is written in.
            n.DefaultValue = Dictionary.GetResource("strMeasureNumber")
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("Ratio", GetType(Double))
            n.DefaultValue = 0
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("Quantity", GetType(Double))
            n.DefaultValue = 0
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("PriceIn", GetType(Double))
            n.DefaultValue = 0
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("CurrentPriceIn", GetType(Double))
            n.DefaultValue = 0
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("PriceOut", GetType(Double))
            n.DefaultValue = 0
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("RowAmount", GetType(Double))
            n.DefaultValue = 0
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("PaintDuplicate", GetType(Boolean))
            n.DefaultValue = False
            RawMaterialsTable.Columns.Add(n)
            n = New DataColumn("PriceDisparity", GetType(Boolean))
            n.DefaultValue = False
            RawMaterialsTable.Columns.Add(n)
        End Sub
        Public Sub ResetAutoIncrementColumn()

            ' RawMaterialsTable must already exist, so InitRawMaterialsTable has to run before
            ' this method or before LoadRecipe, which calls it.
            RawMaterialsTable.Rows.Clear()
            With RawMaterialsTable
                ' The seed is first changed to a different value and then set back to 1, which
                ' makes the column restart its counter. After this, the next added row gets
                ' RowNumber 1 even when the seed was already 1.
                .Columns("RowNumber").AutoIncrementSeed = 999999
                .Columns("RowNumber").AutoIncrementStep = -1
                .Columns("RowNumber").AutoIncrementSeed = 1
                .Columns("RowNumber").AutoIncrementStep = 1
            End With
        End Sub

        Public Function Validate() As Boolean

            ' Clearing the flag first means a failed Validate also blocks a later Save that an
            ' earlier successful Validate would have allowed.
            m_Validated = False

            ' Only checks that the two objects exist, and sets InvalidMessage for the caller to
            ' show. The raw material rows themselves are checked in Save.
            If RecipeGoods Is Nothing Then
                InvalidMessage = "Property RecipeGoods is null"
                Return False
            End If

            If RawMaterialsTable Is Nothing Then
                InvalidMessage = "Property RawMaterialsTable is null"
                Return False
            End If

            m_Validated = True
            Return True

        End Function

        ''' <summary>
        ''' Returns True when ProductGood is a raw material of goodID's recipe at any depth.
        ''' Example: the product is A and goodID is B. B's recipe contains C, and C's recipe
        ''' contains A. The query for B returns C, which is not A, so the method recurses into C,
        ''' whose query returns A, and the result is True.
        ''' </summary>
        Public Function CheckForRecursion(goodID As Integer) As Boolean

            Dim rsAccts As New DataSet

            ' A good ID of 0 has no recipe to search, so the method stops here.
            If goodID = 0 Then
                Return False
            End If

            ' Selects the raw materials (RecipeIn rows) that share an Acct with the RecipeOut row of
            ' goodID.
            Dim sql As String = String.Format("SELECT 
                    GoodID 
                FROM 
                    operations 
                WHERE 1=1
                    AND OperType = {0}
                    AND Acct = (SELECT Acct 
                                FROM operations o 
                                WHERE 1=1
                                    AND o.GoodID = ? 
                                    AND o.OperType = {1}
                                )", CInt(TOperType.RecipeIn), CInt(TOperType.RecipeOut))


            ' goodID is bound to the placeholder in the subquery. A good with no RecipeOut row
            ' gives a null Acct, so no rows come back and the method returns False.
            rsAccts = dbApplication.ExecuteDataset(sql, goodID)

            For Each rowAcct As DataRow In rsAccts.Tables(0).Rows
                ' ProductGood must be set before the call, because every level of the recursion
                ' compares against its ID.
                If CInt(rowAcct.Item("GoodID")) = ProductGood.ID Then
                    Return True
                End If

                If CheckForRecursion(CInt(rowAcct.Item("GoodID"))) Then
                    Return True
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Turns the main good into a recipe whose only raw material is the packing good, at
        ''' quantity 1, and saves it at once. If either good is not found, the method exits before
        ''' anything is written.
        ''' </summary>
        Public Sub InitPackingRecipe(ByVal mainGoodID As Integer, ByVal packingGoodID As Integer)

            RawMaterialsCost = 0

            ' Loads the goods list so that Find can search it. Find leaves the found good in
            ' RecipeGoods.Good, as the next line relies on.
            RecipeGoods.Load(True, False)

            If RecipeGoods.Find(mainGoodID) <> INomenclature.SearchResultsType.srtSearchComplete Then
                Exit Sub
            End If

            ProductGood = RecipeGoods.Good

            ' After this Find, RecipeGoods.Good is the packing good, and the rows below copy their
            ' values from it.
            If RecipeGoods.Find(packingGoodID) <> INomenclature.SearchResultsType.srtSearchComplete Then
                Exit Sub
            End If

            ' The table must exist before LoadRecipe runs, because LoadRecipe resets its RowNumber
            ' column.
            InitRawMaterialsTable()


            ' Only the Acct of the existing recipe is taken from the loaded rows. Save therefore
            ' overwrites that recipe, and its old raw materials are replaced by the single packing
            ' row.
            Dim rsRecipe As DataTable = LoadRecipe(mainGoodID)

            If rsRecipe.Rows.Count > 0 Then
                For Each rowProduct As DataRow In rsRecipe.Rows
                    If CInt(rowProduct.Item("OperType")) = CInt(TOperType.RecipeOut) Then

                        ' ProductGood is read into a local, changed and assigned back. If TGood is
                        ' a structure, setting the field through the property would change only a
                        ' copy.
                        Dim good As TGood = ProductGood
                        good.RecipeAcct = CInt(rowProduct.Item("Acct"))
                        ProductGood = good

                    End If
                Next
            End If


            ' Restarts numbering so that the packing row gets RowNumber 1.
            ResetAutoIncrementColumn()
            RawMaterialsTable.Rows.Add()
            RawMaterialsTable.Rows(0).BeginEdit()
            RawMaterialsTable.Rows(0).Item("ID") = RecipeGoods.Good.ID
            RawMaterialsTable.Rows(0).Item("Name") = RecipeGoods.Good.Name
            RawMaterialsTable.Rows(0).Item("OriginalGoodName") = RecipeGoods.Good.Name
            RawMaterialsTable.Rows(0).Item("Measure") = RecipeGoods.Good.Measure1
            ' With Ratio 1 and Quantity 1, Save writes a RecipeIn quantity of 1 × 1 = 1 for the
            ' packing.
            RawMaterialsTable.Rows(0).Item("Ratio") = 1
            RawMaterialsTable.Rows(0).Item("Quantity") = 1
            RawMaterialsTable.Rows(0).Item("PriceIn") = RecipeGoods.Good.PriceIn
            RawMaterialsTable.Rows(0).Item("PriceOut") = RecipeGoods.Good.PriceOut2
            ' The cost of the recipe is the packing's PriceIn, rounded to 2 places by MIRound.
            ' Save may then write this value as the main good's PriceIn.
            RawMaterialsCost = RawMaterialsCost + MIRound(RecipeGoods.Good.PriceIn, 2)
            RawMaterialsTable.Rows(0).EndEdit()

            ' Save shows its own messages on failure, and its result is not checked here.
            Validate()
            Save()

        End Sub

        ''' <summary>
        ''' Returns every RecipeIn and RecipeOut row of each Acct in which productGoodID is the
        ''' RecipeOut good, joined with goods for name, measure and prices. The product ID is
        ''' formatted into the SQL text as an integer, and the two operation types are bound as
        ''' parameters.
        ''' </summary>
        Friend Function LoadRecipe(ByVal productGoodID As Integer) As DataTable

            ResetAutoIncrementColumn()

            Dim sql As String = String.Format("SELECT 
                    Acct, 
                    GoodID, 
                    Qtty, 
                    OperType, 
                    goods.Name AS GoodName, 
                    goods.Measure1 AS GoodMeasure, 
                    goods.PriceIn AS goodPriceIn, 
                    goods.PriceOut2 AS goodPriceOut 
                FROM 
                    operations, goods 
                WHERE 1=1
                    AND operations.GoodID = goods.ID 
                    AND OperType IN (?, ?) 
                    AND Acct IN (SELECT DISTINCT Acct FROM operations WHERE OperType = {0} AND GoodID = {1})", CInt(TOperType.RecipeOut), productGoodID)

            Try

                ' Copy returns a table that is detached from the DataSet the call produced.
                Return dbApplication.ExecuteDataset(sql, CInt(TOperType.RecipeIn), CInt(TOperType.RecipeOut)).Tables(0).Copy()

            Catch ex As Exception
                ErrorReport.ShowError(ex, "RecipeForm.LoadRecipe", "")
            End Try
            ' On failure the error is shown and an empty table with no columns is returned, so
            ' callers see Rows.Count = 0.
            Return New DataTable()

        End Function

        'Сохраняет рецепт
        Public Function Save() As Boolean

            Dim RecipeWasEmptyBefore As Boolean
            Dim sqlRecipeInsert As String
            Dim i As Integer
            Dim Acct As Integer

            ' The result of Find is not checked. currentGood is the copy whose IsRecipe and
            ' PriceIn values are changed and then logged.
            RecipeGoods.Find(ProductGood.ID)
            Dim currentGood As TGood = RecipeGoods.Good

            ' Busy(False) in the outer Finally undoes this on every exit path, including the early
            ' returns.
            Busy(True)

            Try

                ' This check sits inside the outer Try, so the Finally still clears the flag and
                ' the busy state.
                If Not m_Validated Then
                    MIMessageBox.Show("Incorrect use of Save without Validate", "Error", MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                    Return False
                End If

                ' A total quantity of zero, or no rows at all, means the user emptied the recipe. It
                ' is deleted after confirmation. Declining returns False and leaves the database
                ' unchanged.
                Dim totalQuantity As Object = RawMaterialsTable.Compute("SUM(Quantity)", "")
                If IsDBNull(totalQuantity) OrElse CDbl(totalQuantity) = 0 Then


                    If MIMessageBox.Show(Dictionary.GetResource("strDeleteRecipeRaw"), Dictionary.GetResource("strDeleteRecipe"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                        Try

                            dbApplication.BeginTransaction()

                            ' Deletes every recipe row under the product's current Acct, clears
                            ' its IsRecipe flag, and removes the "RI" plus Acct entry in the same
                            ' format that GetNextAcct reserves.
                            dbApplication.ExecuteNonQuery("DELETE FROM operations WHERE OperType IN (?,?) AND Acct = ? ", CInt(TOperType.RecipeIn), CInt(TOperType.RecipeOut), Me.ProductGood.RecipeAcct)

                            dbApplication.ExecuteNonQuery("UPDATE goods SET IsRecipe = 0 WHERE ID = ?", ProductGood.ID)

                            sqlRecipeInsert = "DELETE FROM nextacct "
                            sqlRecipeInsert = sqlRecipeInsert + "WHERE NextAcct = ?"
                            dbApplication.ExecuteNonQuery(sqlRecipeInsert, "RI" & Me.ProductGood.RecipeAcct)

                            ' The log records the good with IsRecipe already set to False,
                            ' matching the update above.
                            If m_Config.MustLogAdvancedData Then
                                currentGood.IsRecipe = False
                                Me.RecipeGoods.Good = currentGood
                                Me.RecipeGoods.LogNomenclatureData(Common.TNomenclatureActionSource.nasRecipeDelete, "E")
                            End If

                            dbApplication.CommitTransaction()
                            ' The Finally block still runs after this Return.
                            Return True

                        Catch ex As DatabaseConnectionException
                            dbApplication.RollBackTransaction()
                            WriteError(ex, "Recipe.Save.Delete")
                            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                            Return False
                        Catch ex As DatabaseNoSpaceException
                            dbApplication.RollBackTransaction()
                            WriteError(ex, "Recipe.Save.Delete")
                            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                            Return False
                        Catch ex As DatabaseCorruptedException
                            dbApplication.RollBackTransaction()
                            WriteError(ex, "Recipe.Save.Delete")
                            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                            Return False
                        Catch ex As ReplicationIdentityRangeException
                            dbApplication.RollBackTransaction()
                            WriteError(ex, "Recipe.Save.Delete")
                            MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                            Return False
                        Catch ex As DatabaseTriggerMessageException
                            dbApplication.RollBackTransaction()
                            WriteError(ex, "Recipe.Save.Delete")
                            MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                            Return False
                        Catch ex As Exception
                            dbApplication.RollBackTransaction()
                            ErrorReport.ShowError(ex, "Recipe.Save.Delete", "")
                            MIMessageBox.Show(Dictionary.GetResource("strOperSaveError"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                            Return False
                        End Try

                    End If

                    ' Reached only when the user declines the deletion.
                    Return False

                End If

                Try

                    dbApplication.BeginTransaction()

                    ' Записываем рецепт в базу данных -----------------------------------------------------------------------------------------
                    If ProductGood.RecipeAcct > 0 Then

                        ' Удаляем старый рецепт 
                        dbApplication.ExecuteNonQuery("DELETE FROM operations WHERE OperType IN (?, ?) AND Acct = ? ", CInt(TOperType.RecipeIn), CInt(TOperType.RecipeOut), ProductGood.RecipeAcct)

                        ' Формируем новый массив данных
                        Acct = ProductGood.RecipeAcct

                        ' Editing an existing recipe keeps its Acct, so the deleted rows are
                        ' written again under the same number.
                        dbApplication.ApplicationLog(GetResStringWithParams(Dictionary.GetResource("strEditRecipe"), {ProductGood.Name}), m_Config.ActiveUserID)

                        ' Setting this to True on the edit path means the advanced nomenclature
                        ' log at the end runs only when a new Acct was allocated.
                        RecipeWasEmptyBefore = True

                    Else

                        ' A result of 0 means no Acct could be reserved or found, so the
                        ' transaction is rolled back before any row is inserted.
                        Acct = GetNextAcct(TOperType.RecipeIn)
                        If Acct = 0 Then
                            dbApplication.RollBackTransaction()
                            MIMessageBox.Show(Dictionary.GetResource("strOperSaveError"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                            Return False
                        End If

                    End If
                    ' The statement lists 22 columns and has 21 placeholders. UserRealTime is
                    ' filled by the database server's GETDATE().
                    sqlRecipeInsert = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"

                    For i = 0 To RawMaterialsTable.Rows.Count - 1

                        ' Rows with no good chosen (ID 0) or with a quantity of 0 or less are
                        ' skipped, so blank rows in the table are not saved.
                        If CInt(RawMaterialsTable.Rows(i)("ID")) > 0 AndAlso CDbl(RawMaterialsTable.Rows(i)("Quantity")) > 0 Then

                            Dim priceIn As Double = CDbl(RawMaterialsTable.Rows(i)("PriceIn"))
                            Dim priceOut As Double = CDbl(RawMaterialsTable.Rows(i)("PriceOut"))

                            ' The stored quantity is Quantity × Ratio. For example, Quantity 2.5
                            ' and Ratio 0.4 store 1.0. PartnerID and ObjectID are 1, Sign is 0,
                            ' currency and rate are 1, and the date is today's date as text.
                            dbApplication.ExecuteNonQuery(sqlRecipeInsert,
                                CInt(TOperType.RecipeIn), Acct, CInt(RawMaterialsTable.Rows(i)("ID")), 1, 1, m_Config.ActiveUserID,
                                CDbl(RawMaterialsTable.Rows(i)("Quantity")) * CDbl(RawMaterialsTable.Rows(i)("Ratio")),
                                0, priceIn, priceOut, 0, 0, 0, 1, 1, Now.ToString("yyyy-MM-dd"), " ", 1,
                                " ", 0, m_Config.ActiveUserID)

                        End If

                    Next

                    ' The product row always has a quantity of 1, so each RecipeIn quantity is the
                    ' amount used for one unit of the product.
                    Dim tmpPriceIn As Double = ProductGood.PriceIn
                    Dim tmpPriceOut As Double = ProductGood.PriceOut2

                    dbApplication.ExecuteNonQuery(sqlRecipeInsert, CInt(TOperType.RecipeOut), Acct, ProductGood.ID, 1, 1, m_Config.ActiveUserID, 1, 0, tmpPriceIn, tmpPriceOut, 0, 0, 0, 1, 1, Now.ToString("yyyy-MM-dd"), " ", 1, " ", 0, m_Config.ActiveUserID)
                    ' The flag is set to -1 here and to 0 when a recipe is deleted.
                    dbApplication.ExecuteNonQuery("UPDATE goods SET IsRecipe=-1 WHERE ID=?", ProductGood.ID)
                    currentGood.IsRecipe = True

                    ' оновлення собівартості
                    If (DBLayer.Operations_DBL.ItemQttyFromOperations(dbApplication, ProductGood.ID) <= 0) Then
                        ' The cost is changed only while the product's quantity in operations is 0
                        ' or less.
                        dbApplication.ExecuteNonQuery("UPDATE goods SET PriceIn = ? WHERE ID = ?", RawMaterialsCost, ProductGood.ID)
                        ' The store rows keep the good's price, which the production's average then finds in them.
                        If Not m_Config.Lot Then dbApplication.ExecuteNonQuery("UPDATE store SET Price = ? WHERE GoodID = ?", RawMaterialsCost, ProductGood.ID)
                        currentGood.PriceIn = RawMaterialsCost
                    End If

                    If m_Config.MustLogAdvancedData Then
                        If (Not RecipeWasEmptyBefore) Then
                            Me.RecipeGoods.Good = currentGood
                            Me.RecipeGoods.LogNomenclatureData(Common.TNomenclatureActionSource.nasRecipe, "E")
                        End If
                    End If

                    ' Every insert and update above is committed together, and any exception in
                    ' the handlers below rolls all of them back.
                    dbApplication.CommitTransaction()

                Catch ex As DatabaseConnectionException
                    dbApplication.RollBackTransaction()
                    WriteError(ex, "Recipe.Save")
                    MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                    Return False
                Catch ex As DatabaseNoSpaceException
                    dbApplication.RollBackTransaction()
                    WriteError(ex, "Recipe.Save")
                    MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                    Return False
                Catch ex As DatabaseCorruptedException
                    dbApplication.RollBackTransaction()
                    WriteError(ex, "Recipe.Save")
                    MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                    Return False
                Catch ex As ReplicationIdentityRangeException
                    dbApplication.RollBackTransaction()
                    WriteError(ex, "Recipe.Save")
                    MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                    Return False
                Catch ex As DatabaseTriggerMessageException
                    dbApplication.RollBackTransaction()
                    WriteError(ex, "Recipe.Save")
                    MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                    Return False
                Catch ex As Exception
                    dbApplication.RollBackTransaction()
                    WriteError(ex, "Recipe.Save")
                    MIMessageBox.Show(Dictionary.GetResource("strOperSaveError"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                    Return False
                End Try

            Catch ex As Exception
                ' Catches failures outside the database transaction, such as Find, Compute or a
                ' message box.
                ErrorReport.ShowError(ex, "Recipe.Save", "")
                Return False
            Finally
                Busy(False)
                ' Each Save therefore needs a new call to Validate first.
                m_Validated = False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Reserves a new Acct by inserting "RI" plus a candidate number into nextacct. A
        ''' successful insert ends the loop, and any other failure moves on to a fresh candidate.
        ''' After 2 minutes, a candidate that no operation of this type uses yet is accepted without
        ''' a reservation. After 2.5 minutes the method gives up and returns 0.
        ''' </summary>
        Private Function GetNextAcct(ByVal OperType As TOperType) As Integer

            Dim qNum As Integer
            Dim prefix As String
            Dim insertQuery As String
            Dim AcctTry As Integer
            Dim Success As Boolean
            Dim TimeOut As Date
            Dim TimeOutNumTry As Date

            ' визначення наступного Acct у нетранзакційному режимі

            qNum = GetNextAcctA(OperType)
            ' 0 comes from a failed MAX query and is passed on unchanged as a failure.
            If qNum = 0 Then
                Return 0
            End If

            ' Код интересующей нас prefix в nextacct имеет вид "RI" & qNum.toString()
            prefix = "RI"
            insertQuery = "INSERT INTO nextacct (NextAcct) VALUES ('" & prefix & qNum.ToString & "')"

            ' запис в nextacct у нетранзакційному режимі з перевіркою наявності такого ж значення acct у базі та контролем часу очікування
            AcctTry = qNum
            ' 60 × 2.5 = 150 seconds in total, and the check below starts after 60 × 2 = 120
            ' seconds.
            TimeOut = Date.Now.AddSeconds(60 * 2.5)         ' загальний час очікування (секунд)
            TimeOutNumTry = Date.Now.AddSeconds(60 * 2)     ' час, після якого перевіряється наявність номера в базі     ' (секунд)
            ' True here means keep trying. The flag turns False once an insert succeeds.
            Success = True

            ' The loop retries at once, with no pause between tries, until the insert succeeds or
            ' 150 seconds have passed.
            While Date.Compare(TimeOut, Date.Now) > 0 And Success
                Try
                    dbApplication.ExecuteNonQuery(insertQuery)   ' запис має бути без лапок, бо в ньому є апостроф
                    Success = False
                Catch ex As DatabaseConnectionException
                    ' These database failures are thrown again, so Save's handlers roll back and
                    ' show the specific message.
                    Throw ex
                Catch ex As DatabaseNoSpaceException
                    Throw ex
                Catch ex As DatabaseCorruptedException
                    Throw ex
                Catch ex As ReplicationIdentityRangeException
                    Throw ex
                Catch ex As DatabaseTriggerMessageException
                    Throw ex
                Catch ex As Exception
                    ' Any other exception counts as a failed reservation. After the 120-second
                    ' mark, the candidate is accepted if no operation of this type uses it.
                    If Date.Compare(Date.Now, TimeOutNumTry) > 0 Then
                        If CStr(dbApplication.ExecuteScalar("SELECT Count(Acct) FROM operations WHERE Acct = " & AcctTry.ToString() & " AND OperType = " & CInt(OperType).ToString())) = "0" Then
                            WriteError(New Exception(Dictionary.GetResource("strNextAcctConflict")), "RecipeForm.GetNextAcct.TimeOut")
                            Return AcctTry
                        End If
                    End If
                    ' A new candidate is taken from the current maximum, and the insert statement
                    ' is rebuilt for it.
                    AcctTry = GetNextAcctA(OperType)
                    insertQuery = "INSERT INTO nextacct (NextAcct) VALUES ('" & prefix & AcctTry.ToString & "')"
                End Try
            End While

            ' Success is False only when an insert succeeded. If the time ran out first, 0 is
            ' returned and Save rolls back.
            If Success = False Then
                Return AcctTry
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Returns one more than the highest Acct for the operation type. For example, a highest
        ''' RecipeIn Acct of 41 gives 42.
        ''' </summary>
        Private Function GetNextAcctA(ByVal OperType As TOperType) As Integer

            Dim selectQuery As String
            Dim qNum As Integer

            ' Формируем запрос SQL
            selectQuery = "SELECT MAX(Acct)+1 FROM operations WHERE OperType = " & CInt(OperType).ToString()

            Try
                qNum = CInt(dbApplication.ExecuteScalar(selectQuery))
            Catch ex As InvalidCastException
                ' With no rows of this type, MAX is null, CInt fails with InvalidCastException,
                ' and numbering starts at 1.
                qNum = 1
            Catch ex As Exception
                ErrorReport.ShowError(ex, "RecipeComplexForm.GetNextAcctA", "")
                ' Any other failure is shown and returns 0, which GetNextAcct and Save treat as
                ' "no number".
                Return 0
            End Try

            Return qNum

        End Function

    End Class

End Namespace
