' Base for production documents, in which raw materials leave stock and finished products enter it
' as paired store movements. The constructor builds three in-memory tables: production lines, raw
' materials and their lot notes. Validate calls the derived class's PrepareOperation, then turns
' every production line into a pending store change through FillQuantity and checks the stock.
' Save walks the production lines inside one database transaction. For each line it assigns a
' document number and a source document ID, shared by lines with the same Acct or InternalNo,
' creates missing lots for recipe lines, adjusts purchase prices, inserts the operation row and
' finally updates the store.
Imports Telbebex.Common.CommonModule

Namespace Operations
	''' <summary>
	''' Provides an abstract base class that represents the common properties 
	''' and operations for children classes.
	''' </summary>
    Public MustInherit Class ProductionBase
        Inherits operations

#Region "Fields"
        'Tables
        Protected productionTable As DataTable
        ''' <summary>
        ''' Raw material lines shown through RawMaterialsData. RowNumber is generated by the table,
        ''' and Quantity, UnitPrice and Amount default to 0, so a row added with only a few values
        ''' is still complete.
        ''' </summary>
        Protected rawMaterialsTable As DataTable

        'Dataviews
        Private dvRawMaterials As DataView


        'Lot info for raw materials
        Protected rawMaterialsNotesTable As DataTable
        ''' <summary>
        ''' Both views are the DefaultView of their table, assigned in InitProductionTable. Rows
        ''' added to or cleared from the tables therefore show up through RawMaterialsData and
        ''' RawMaterialsNotesData without building a new view.
        ''' </summary>
        Private dvRawMaterialsNotes As DataView
        '' Lot info for added products
        Protected htAddedProducts As Hashtable

        'Helper
        Private previousSign As Integer = Integer.MaxValue
        'Constants

        'Float number decimal values less than this one is not considered as currency
        Private Const floatDecimalPrice As String = "0.000001"
#End Region

#Region "Constructor"

        ''' <summary>
        ''' Creates a new ProductionBase instance.
        ''' </summary>
        ''' <param name="dbApp">The application database instance.</param>
        ''' <param name="dbRepl">The database for read-only access.</param>
        ''' <param name="currentConfig">Current configuration information.</param>
        Public Sub New(ByVal dbApp As Data.Database, _
          ByVal dbRepl As Data.Database, _
          ByVal currentConfig As Setup.Configuration)
            ' Prices for this operation come from the purchase side, which matches the PriceIn and
            ' VatIn calculation columns chosen below.
            MyBase.New(dbApp, dbRepl, currentConfig, Common.CommonModule.DiscountedPrice.PriceIn)

            ' Production is recorded against a fixed partner ID of 1 rather than a partner chosen
            ' by the user.
            partnerID = 1

            'Disable cash mode payment
            operOptions.HasPayment = False
            ' Payment is switched off and lots are not split, so a line keeps the single lot it
            ' was entered with.
            operOptions.SplitLots = False

            ' These column names drive the base class totals; here they point at the purchase
            ' price and purchase VAT.
            calculationPrice = "PriceIn"
            calculationVAT = "VatIn"

            ' Runs last, after the base constructor and options are set, so the production tables
            ' and views exist before any property or Validate call can reach them.
            InitProductionTable()

        End Sub

#End Region


#Region "Dispose"
#Disable Warning
        ''' <summary>
        ''' Releases the production and raw material tables and the raw materials view only on the
        ''' first call with disposing True; later calls and finalizer calls skip straight to the
        ''' base class.
        ''' </summary>
        Public Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If Not disposed Then
                    If disposing Then
                        If (productionTable IsNot Nothing) Then
                            productionTable.Dispose()
                        End If
                        If (rawMaterialsTable IsNot Nothing) Then
                            rawMaterialsTable.Dispose()
                        End If
                        If (dvRawMaterials IsNot Nothing) Then
                            dvRawMaterials.Dispose()
                        End If

                    End If
                End If
            Finally
                ' In a Finally block so the base class is disposed even if disposing one of the
                ' tables throws.
                MyBase.Dispose(disposing)
            End Try
        End Sub
#Enable Warning

#End Region

        ''' <summary>
        ''' Called by Validate after every grid row has been checked and before FillQuantity runs.
        ''' Whatever rows productionTable holds after this call are the ones that become store
        ''' changes and, in Save, operation rows.
        ''' </summary>
        Protected MustOverride Sub PrepareOperation()

        ''' <summary>
        ''' Save uses this type for Sign -1 lines and resets m_operType to it after each line. With
        ''' OperTypeOut it also forms the OperType filter in GetNextSrcDocID, so source IDs are
        ''' numbered across both halves of a production.
        ''' </summary>
        Protected MustOverride ReadOnly Property OperTypeIn() As TOperType

        Protected MustOverride ReadOnly Property OperTypeOut() As TOperType


        '' <summary>
        '' Gets dataview for raw materials
        '' </summary>
        Public ReadOnly Property RawMaterialsData() As DataView
            Get
                Return dvRawMaterials
            End Get
        End Property

        '' <summary>
        '' Gets dataview for raw materials notes
        '' </summary>
        Public ReadOnly Property RawMaterialsNotesData() As DataView
            Get
                Return dvRawMaterialsNotes
            End Get
        End Property

        ''' 
        ''' Initializes production table
        ''' 
        Private Sub InitProductionTable()
            ' Builds the schema of all three tables. Every column except RowNumber gets a default,
            ' so the CInt, CDbl and CStr conversions used elsewhere in this class do not meet
            ' DBNull on rows filled with only a few values.
            productionTable = New DataTable("Production")
            productionTable.Columns.Clear()

            Dim dcAcct As New DataColumn("Acct", GetType(Integer))
            dcAcct.DefaultValue = 0
            productionTable.Columns.Add(dcAcct)

            Dim dcInternalNo As New DataColumn("InternalNo", GetType(Integer))
            dcInternalNo.DefaultValue = 0
            productionTable.Columns.Add(dcInternalNo)

            Dim dcGoodID As New DataColumn("GoodID", GetType(Integer))
            dcGoodID.DefaultValue = 0
            productionTable.Columns.Add(dcGoodID)

            Dim dcName As New DataColumn("Name", GetType(String))
            dcName.DefaultValue = " "
            productionTable.Columns.Add(dcName)

            Dim dcIsRecipe As New DataColumn("IsRecipe", GetType(Boolean))
            ' The integer 0 is converted to the Boolean column type, so new rows start as
            ' non-recipe lines. Save, UpdatePrices and GetRecipePriceIn read this flag to single
            ' out recipe lines.
            dcIsRecipe.DefaultValue = 0
            productionTable.Columns.Add(dcIsRecipe)

            Dim dcQuantity As New DataColumn("Quantity", GetType(Double))
            dcQuantity.DefaultValue = 0
            productionTable.Columns.Add(dcQuantity)

            Dim dcStoreQtty As New DataColumn("StoreQtty", GetType(Double))
            dcStoreQtty.DefaultValue = 0
            productionTable.Columns.Add(dcStoreQtty)

            ' Sign is expected to be -1 or 1. FillQuantity multiplies Quantity by it; for example,
            ' Sign -1 with Quantity 3 gives a store change of -3. Save maps -1 to OperTypeIn and 1
            ' to OperTypeOut.
            Dim dcSign As New DataColumn("Sign", GetType(Integer))
            dcSign.DefaultValue = 0
            productionTable.Columns.Add(dcSign)

            Dim dcPriceIn As New DataColumn("PriceIn", GetType(Double))
            dcPriceIn.DefaultValue = 0
            productionTable.Columns.Add(dcPriceIn)

            Dim dcPriceOut As New DataColumn("PriceOut", GetType(Double))
            dcPriceOut.DefaultValue = 0
            productionTable.Columns.Add(dcPriceOut)

            Dim dcLotName As New DataColumn("LotName", GetType(String))
            dcLotName.DefaultValue = " "
            productionTable.Columns.Add(dcLotName)

            Dim dcLotId As New DataColumn("LotID", GetType(Integer))
            ' LotID defaults to 1, the same value GetOperationData uses when lots are off or the
            ' cell is null. InsertNewLotsFromProduction overwrites it on recipe rows whose product
            ' lot is new.
            dcLotId.DefaultValue = 1
            productionTable.Columns.Add(dcLotId)

            ' Index into OperationTable of the product row this line belongs to. FillQuantity
            ' reports it as the store row index, so quantity errors point at a grid row, and Save
            ' passes it to InsertNewLotsFromProduction.
            Dim dcProductRowIndex As New DataColumn("ProductRowIndex", GetType(Integer))
            dcProductRowIndex.DefaultValue = 0
            productionTable.Columns.Add(dcProductRowIndex)

            Dim dcNote As New DataColumn("Note", GetType(String))
            dcNote.DefaultValue = ""
            productionTable.Columns.Add(dcNote)

            Dim dcGoodType As New DataColumn("GoodType", GetType(Common.CommonModule.GoodType))
            dcGoodType.DefaultValue = Common.CommonModule.GoodType.Standard
            productionTable.Columns.Add(dcGoodType)

            rawMaterialsTable = New DataTable("RawMaterials")
            rawMaterialsTable.Columns.Clear()


            ' Numbered by the table itself, starting at 1 and rising by 1. It is read-only, so
            ' callers never supply it.
            Dim dcRowNumber As New DataColumn("RowNumber", GetType(Integer))
            dcRowNumber.AutoIncrement = True
            dcRowNumber.AutoIncrementSeed = 1
            dcRowNumber.AutoIncrementStep = 1
            dcRowNumber.ReadOnly = True
            rawMaterialsTable.Columns.Add(dcRowNumber)

            Dim dcRecipeID As New DataColumn("RecipeID", GetType(Integer))
            dcRecipeID.DefaultValue = 0
            rawMaterialsTable.Columns.Add(dcRecipeID)

            Dim dcProductID As New DataColumn("ProductID", GetType(Integer))
            dcProductID.DefaultValue = 0
            rawMaterialsTable.Columns.Add(dcProductID)

            Dim dcMaterialName As New DataColumn("MaterialName", GetType(String))
            dcMaterialName.DefaultValue = " "
            rawMaterialsTable.Columns.Add(dcMaterialName)

            Dim dcMaterialQuantity As New DataColumn("Quantity", GetType(Double))
            dcMaterialQuantity.DefaultValue = 0
            rawMaterialsTable.Columns.Add(dcMaterialQuantity)

            Dim dcUnitPrice As New DataColumn("UnitPrice", GetType(Double))
            dcUnitPrice.DefaultValue = 0
            rawMaterialsTable.Columns.Add(dcUnitPrice)

            Dim dcLotNameForTable As New DataColumn("LotName", GetType(String))
            dcLotNameForTable.DefaultValue = " "
            rawMaterialsTable.Columns.Add(dcLotNameForTable)

            Dim dcLotEndDate As New DataColumn("LotEndDate", GetType(Date))
            dcLotEndDate.DefaultValue = Nothing
            rawMaterialsTable.Columns.Add(dcLotEndDate)


            Dim dcAmount As New DataColumn("Amount", GetType(Double))
            dcAmount.DefaultValue = 0
            rawMaterialsTable.Columns.Add(dcAmount)

            Dim dcIsEnoughQtty As New DataColumn("IsEnoughQtty", GetType(Boolean))
            ' Lines start out as having enough stock until something sets this flag to False.
            dcIsEnoughQtty.DefaultValue = True
            rawMaterialsTable.Columns.Add(dcIsEnoughQtty)


            Dim dcLotIDForTable As New DataColumn("LotID", GetType(Integer))
            dcLotIDForTable.DefaultValue = 1
            rawMaterialsTable.Columns.Add(dcLotIDForTable)


            Dim dcGoodIDForTable As New DataColumn("GoodID", GetType(Integer))
            dcGoodIDForTable.DefaultValue = 0
            rawMaterialsTable.Columns.Add(dcGoodIDForTable)


            Dim dcNoteForTable As New DataColumn("Note", GetType(String))
            dcNoteForTable.DefaultValue = ""
            rawMaterialsTable.Columns.Add(dcNoteForTable)

            Dim dcGoodTypeForTable As New DataColumn("GoodType", GetType(Common.CommonModule.GoodType))
            dcGoodTypeForTable.DefaultValue = Common.CommonModule.GoodType.Standard
            rawMaterialsTable.Columns.Add(dcGoodTypeForTable)


            ' Lot notes for raw materials. Each entry carries RecipeID, GoodID and
            ' ProductRowNumber next to the lot name and ID, so it can be matched to a material and
            ' to a product row.
            rawMaterialsNotesTable = New DataTable("RawMaterialsNotes")
            rawMaterialsNotesTable.Columns.Clear()

            Dim dcRecipeIDForNotes As New DataColumn("RecipeID", GetType(Integer))
            dcRecipeIDForNotes.DefaultValue = 0
            rawMaterialsNotesTable.Columns.Add(dcRecipeIDForNotes)

            Dim dcLotNameForNotes As New DataColumn("LotName", GetType(String))
            dcLotNameForNotes.DefaultValue = ""
            rawMaterialsNotesTable.Columns.Add(dcLotNameForNotes)


            Dim dcLotIDForNotes As New DataColumn("LotID", GetType(Integer))
            dcLotIDForNotes.DefaultValue = 1
            rawMaterialsNotesTable.Columns.Add(dcLotIDForNotes)


            Dim dcGoodIDForNotes As New DataColumn("GoodID", GetType(Integer))
            dcGoodIDForNotes.DefaultValue = 0
            rawMaterialsNotesTable.Columns.Add(dcGoodIDForNotes)

            Dim dcProductRowNumberForNotes As New DataColumn("ProductRowNumber", GetType(Integer))
            dcProductRowNumberForNotes.DefaultValue = 0
            rawMaterialsNotesTable.Columns.Add(dcProductRowNumberForNotes)

            Dim dcNoteForNotes As New DataColumn("Note", GetType(String))
            dcNoteForNotes.DefaultValue = ""
            rawMaterialsNotesTable.Columns.Add(dcNoteForNotes)


            Dim dcGoodTypeForNotes As New DataColumn("GoodType", GetType(Common.CommonModule.GoodType))
            dcGoodTypeForNotes.DefaultValue = Common.CommonModule.GoodType.Standard
            rawMaterialsNotesTable.Columns.Add(dcGoodTypeForNotes)

            ' A new, empty hashtable is created on each call, so nothing added to it before
            ' survives a call.
            htAddedProducts = New Hashtable

            ' The views are taken only after all columns exist, so sorting or filtering on them
            ' can name any column.
            dvRawMaterials = rawMaterialsTable.DefaultView
            dvRawMaterialsNotes = rawMaterialsNotesTable.DefaultView

            dcGoodTypeForNotes.Dispose()

        End Sub

        ''' <summary>
        ''' Insert new lots from production
        ''' </summary>
        ''' <param name="productRowIndex">The production row index for product.</param>
        ''' <param name="materialRowIndex">The production row index for raw material.</param>
        Private Sub InsertNewLotsFromProduction(ByVal productRowIndex As Integer, _
                                                ByVal materialRowIndex As Integer)

            ' Without lots there is nothing to create, so the method does nothing and production
            ' lines keep their LotID.
            If IsLotsActive Then
                Dim sql As String
                Dim parameterValues As Object()
                Dim insertValues As Object()
                Dim lotID As Integer
                ' The product is read from the grid's OperationTable by productRowIndex, not from
                ' productionTable; the lot it points to is the one the product should receive.
                Dim rowProduct As DataRow = OperationTable.Rows(productRowIndex)
                Dim rowProductLot As DataRow
                ' A LotID of -1 or less marks a lot that was entered but not yet stored in the
                ' lots table; rows with an existing lot ID are left untouched.
                If CInt(rowProduct("LotID")) <= -1 Then

                    'Insert only new lots
                    'Case: if not exists this lot in lots table
                    rowProductLot = rowProduct.GetChildRows("GoodLots")(0)


                    Dim serialNo As String
                    ' Missing serial numbers and locations become a single space, so the lookup
                    ' below compares against the same value the insert would store.
                    If rowProductLot("SerialNo") Is DBNull.Value Then
                        serialNo = " "
                    Else
                        serialNo = CStr(rowProductLot("SerialNo"))
                    End If

                    Dim strEndDate As String
                    ' A null or empty Date becomes Nothing; other dates are formatted as short
                    ' date strings. This drops any time part, and IsDate and CDate below convert
                    ' the string back in the current culture.
                    If rowProductLot("EndDate") Is DBNull.Value OrElse CDate(rowProductLot("EndDate")) = Nothing Then
                        strEndDate = Nothing
                    Else
                        strEndDate = CDate(rowProductLot("EndDate")).ToShortDateString()
                    End If

                    Dim strProductionDate As String
                    If rowProductLot("ProductionDate") Is DBNull.Value OrElse CDate(rowProductLot("ProductionDate")) = Nothing Then
                        strProductionDate = Nothing
                    Else
                        strProductionDate = CDate(rowProductLot("ProductionDate")).ToShortDateString()
                    End If

                    Dim location As String
                    If rowProductLot("Location") Is DBNull.Value Then
                        location = " "
                    Else
                        location = CStr(rowProductLot("Location"))
                    End If

                    ' Four query shapes cover the four null combinations of EndDate and
                    ' ProductionDate, because "= NULL" never matches in SQL. For example, an end
                    ' date without a production date takes the second branch, which has three
                    ' parameters. insertValues always holds four items, with Nothing in the place
                    ' of a missing date.
                    sql = "SELECT ID FROM lots"
                    If (IsDate(strEndDate) AndAlso IsDate(strProductionDate)) Then
                        sql += " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate = ? AND Location = ?"
                        parameterValues = New Object() {serialNo, CDate(strEndDate), CDate(strProductionDate), location}
                        insertValues = New Object() {serialNo, CDate(strEndDate), CDate(strProductionDate), location}

                    ElseIf IsDate(strEndDate) Then
                        sql += " WHERE SerialNo = ? AND EndDate = ? AND ProductionDate IS NULL AND Location = ?"
                        parameterValues = New Object() {serialNo, CDate(strEndDate), location}
                        insertValues = New Object() {serialNo, CDate(strEndDate), Nothing, location}

                    ElseIf IsDate(strProductionDate) Then
                        sql += " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate = ? AND Location = ?"
                        parameterValues = New Object() {serialNo, CDate(strProductionDate), location}
                        insertValues = New Object() {serialNo, Nothing, CDate(strProductionDate), location}

                    Else
                        sql += " WHERE SerialNo = ? AND EndDate IS NULL AND ProductionDate IS NULL AND Location = ?"
                        parameterValues = New Object() {serialNo, location}
                        insertValues = New Object() {serialNo, Nothing, Nothing, location}

                    End If

                    ' An existing lot with the same serial number, dates and location is reused,
                    ' so the same lot is not stored twice.
                    Dim cmdScalar As Object = dbOperations.ExecuteScalar(sql, parameterValues)
                    If cmdScalar IsNot Nothing Then
                        lotID = CInt(cmdScalar)
                    Else
                        'End Date will be specified in the future
                        sql = "INSERT INTO lots (SerialNo, EndDate, ProductionDate, Location) VALUES (?, ?, ?, ?)"
                        dbOperations.ExecuteNonQuery(sql, insertValues)
                        ' After the insert, the new row's identity becomes the lot ID; this
                        ' happens inside the transaction Save opened.
                        lotID = dbOperations.Identity("lots")
                    End If

                    ' Finds the pending store change for this product in UpdateTable. It matches
                    ' on grid row, good, lot name and the temporary negative LotID, and compares
                    ' prices within the floatDecimalPrice tolerance instead of testing equality on
                    ' Double values.
                    Dim dvNewLotForProduct As New DataView(UpdateTable)
                    'RowFilter statement in dataview
                    dvNewLotForProduct.RowFilter = "RowIndex = " & CStr(productRowIndex) & _
                                                   " AND GoodID = " & CStr(rowProduct("GoodID")) & _
                                                   " AND ((LotPrice - " & CDbl(rowProduct("PriceIn")).ToString(System.Globalization.CultureInfo.InvariantCulture) & " < " & floatDecimalPrice & _
                                                   ") OR (LotPrice - " & CDbl(rowProduct("PriceIn")).ToString(System.Globalization.CultureInfo.InvariantCulture) & " > -" & floatDecimalPrice & _
                                                   ")) AND LotName = '" & CStr(rowProduct("LotName")).Replace("'", "''") & _
                                                   "' AND LotID = " & CInt(rowProduct("LotID"))
                    'there is one row
                    If dvNewLotForProduct.Count > 0 Then
                        ' Only the first matching store row receives the real lot ID.
                        dvNewLotForProduct.Item(0)("LotID") = lotID
                    End If
                    dvNewLotForProduct.Dispose()

                    ' The recipe line in productionTable gets the same lot ID, so the operation
                    ' row inserted for it in Save refers to the stored lot.
                    productionTable.Rows(materialRowIndex)("LotID") = lotID
                End If
            End If
        End Sub


        ''' <summary>
        ''' Gets next SrcDocID
        ''' </summary>
        ''' <returns>The next SrcDocID value.</returns>
        Private Function GetNextSrcDocID() As Integer
            ' Next source document ID, one above the highest ID already used by either production
            ' operation type.
            Dim sql As String = "SELECT MAX(SrcDocID) + 1 FROM operations WHERE OperType IN (?, ?)"
            Dim parameterValues() As Object = New Object() {CInt(OperTypeIn), CInt(OperTypeOut)}

            Try
                ' A result that cannot be converted to Integer raises InvalidCastException and
                ' yields 1, the first ID. Any other failure yields 0.
                Return CInt(dbOperations.ExecuteScalar(sql, parameterValues))
            Catch exc As InvalidCastException
                Return 1
            Catch exc As Exception
                Return 0
            End Try
        End Function

 
        ''' <summary>
        ''' Gets the form name for production current transaction
        ''' </summary>
        ''' <returns>The form name for current transaction.</returns>
        Public Overrides Function GetFormText() As String
            Return Resources.Dictionary.GetResource("strProductionToolbar")
        End Function


        ''' <summary>
        ''' Validates all information entered by user in data source table.
        ''' </summary>
        ''' <returns>
        ''' True if validate success; otherwise, False.
        ''' </returns>
        Public Overrides Function Validate() As Boolean
            Try
                ' UpdateTable is rebuilt from scratch on every call, so store changes from an
                ' earlier validation attempt cannot be counted twice.
                UpdateTable.Clear()

                For rowIndex As Integer = 0 To OperationTable.Rows.Count - 1
                    ' Grid rows with a blank name or without a positive GoodID are treated as
                    ' empty and skipped.
                    If (OperationTable.Rows(rowIndex)("Name").ToString().Trim() <> String.Empty) AndAlso _
                       (CInt(OperationTable.Rows(rowIndex)("GoodID")) > 0) Then

                        ' The first row that fails the general checks stops validation; the base
                        ' check leaves the reason in m_invalidData.
                        If Not GeneralValidation(rowIndex) Then
                            Return False
                        End If


                        If IsLotsActive Then
                            ' If the lot entered on the row resolves to a different lot ID, the
                            ' row is updated in place, so later steps work with the resolved ID.
                            Dim lotID As Integer = GetOperationLots(OperationTable.Rows(rowIndex))
                            If lotID <> CInt(OperationTable.Rows(rowIndex)("LotID")) Then
                                'Current lot data is changed.
                                OperationTable.Rows(rowIndex)("LotID") = lotID
                            End If
                        End If
                    End If
                Next rowIndex

                ' Must run before the loop below, because that loop reads productionTable, which
                ' the derived class fills here.
                PrepareOperation()

                ' Each production line adds its signed quantity to UpdateTable; ValidateQuantity
                ' then reads the result.
                For i As Integer = 0 To productionTable.Rows.Count - 1
                    FillQuantity(i)
                Next

                ' check the quantity
                If Not IsNegativeQtty Then
                    If Not ValidateQuantity() Then
                        Return False
                    End If
                End If

                ' With a lock mode active, a document dated before the lock date is rejected and
                ' the error is attached to row 0, column Name.
                If Config.OperationsLockMode <> Setup.Configuration.EnumLockModes.None Then
                    If m_docDate < Config.GetOperationsLockDate() Then
                        m_invalidData.RowIndex = 0
                        m_invalidData.ColumnName = "Name"
                        m_invalidData.Message = Resources.Dictionary.GetResource("strNewOperationPeriodWarning")
                        Return False
                    End If
                End If
                Return True
            Catch
                ' Any exception during validation is reported as a generic validation error on row
                ' 0, not rethrown.
                m_invalidData.RowIndex = 0
                m_invalidData.ColumnName = "Name"
                m_invalidData.Message = Resources.Dictionary.GetResource("strValidateError")

                Return False
            End Try


        End Function

        ''' <summary>
        ''' Checks only the store changes that take stock out (negative Quantity) against what the
        ''' store holds. With lots active, the check narrows to the line's lot, price and lot ID.
        ''' </summary>
        Protected Overrides Function ValidateQuantity() As Boolean

            If Not IsNegativeQtty Then
                Dim operationId As Integer
                Dim goodId As Integer
                Dim goodName As String
                Dim rowIndex As Integer
                Dim quantity As Double
                Dim lotName As String = String.Empty
                Dim valid As Boolean

                ' Works from UpdateTable, so it sees the signed, combined changes that
                ' FillQuantity produced, not the raw grid rows.
                For Each row As DataRow In UpdateTable.Rows
                    operationId = CInt(row("ObjectID"))
                    goodId = CInt(row("GoodID"))
                    goodName = CStr(row("GoodName"))
                    quantity = CDbl(row("Quantity"))
                    rowIndex = CInt(row("RowIndex"))
                    ' Incoming quantities (zero or positive) cannot run stock short, so they are
                    ' not checked.
                    If quantity < 0 Then

                        If IsLotsActive Then
                            Dim lotPrice As Double = CDbl(row("LotPrice"))
                            lotName = CStr(row("LotName"))
                            Dim lotId As Integer = CInt(row("LotID"))
                            ' The absolute value is passed; for example, a change of -4 asks the
                            ' store for 4 units.
                            valid = ValidateQttyFromStore(operationId, goodId, Math.Abs(quantity), lotPrice, lotName, lotId)
                        Else
                            valid = ValidateQttyFromStore(operationId, goodId, Math.Abs(quantity))
                        End If
                        If Not valid Then
                            ' Reports the first shortage at the grid row carried in RowIndex,
                            ' naming the good, and the lot when lots are active.
                            m_invalidData.RowIndex = rowIndex
                            m_invalidData.ColumnName = "Quantity"
                            If IsLotsActive Then
                                m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidEnoughQttyLots"), goodName, lotName)
                            Else
                                m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidEnoughQtty"), goodName)
                            End If
                            Return False
                        End If

                    End If
                Next
            End If

            Return True
        End Function

        ''' <summary>
        ''' Updates PriceIn value in goods and store tables.
        ''' </summary>
        ''' <param name="rowIndex">The affected row index.</param>
        ''' <remarks>
        ''' Specific for production operation
        ''' </remarks>
        Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
            '>> Prevent the price update for operations other than "New"
            Select Case OperState
                ' Prices are changed only while creating or editing a document; any other state
                ' leaves goods and store prices alone.
                Case Common.CommonModule.TOperationState.New, _
                     Common.CommonModule.TOperationState.EDIT
                    'Allowed
                Case Else
                    Exit Sub
            End Select

            Dim sql As String
            Dim parameterValues As Object()
            Dim goodID As Integer = CInt(productionTable.Rows(rowIndex)("GoodID"))
            Dim qtty As Double = CDbl(productionTable.Rows(rowIndex)("Quantity"))
            Dim priceIn As Double = CDbl(productionTable.Rows(rowIndex)("PriceIn"))

            ' Only recipe lines carry a price to apply; the other lines pass through without any
            ' update.
            If CBool(productionTable.Rows(rowIndex)("isRecipe")) Then


                If Not IsLotsActive Then
                    Select Case lotWorkType
                        Case Setup.Configuration.TWorkMethod.MovingAverage
                            'Calculations for price average
                            Dim res As Object
                            ' Stock on hand before this line is applied, summed over all store
                            ' rows of the good. A null sum counts as zero.
                            sql = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                            parameterValues = New Object() {goodID}

                            res = dbOperations.ExecuteScalar(sql, parameterValues)

                            Dim remaining As Double
                            If IsDBNull(res) Then
                                remaining = 0
                            Else
                                remaining = CDbl(res)
                            End If


                            sql = "SELECT PriceIn FROM goods WHERE ID = ?"
                            parameterValues = New Object() {goodID}
                            Dim currentPriceIn As Double = CDbl(dbOperations.ExecuteScalar(sql, parameterValues))

                            Dim newPrice As Double
                            ' Weighted average of old and new stock. Example: 10 units at 2.00
                            ' plus 5 produced at 3.50 gives (20 + 17.5) / 15 = 2.50. With no stock
                            ' on hand, the new price is simply the recipe price.
                            If (remaining + qtty <> 0) And remaining > 0 Then
                                newPrice = remaining * currentPriceIn
                                newPrice += qtty * priceIn
                                newPrice /= remaining + qtty
                            Else
                                newPrice = priceIn
                            End If


                            ' The extra PriceIn condition makes the update apply only if the price
                            ' has not changed since it was read above; otherwise no row matches
                            ' and the price stays as it is.
                            sql = "UPDATE goods SET PriceIn = ? WHERE ID = ? AND PriceIn = ?"
                            parameterValues = New Object() {newPrice, goodID, currentPriceIn}

                            dbOperations.ExecuteNonQuery(sql, parameterValues)

                            ' Store rows are re-priced only where they still hold the old price,
                            ' matching the goods update.
                            sql = "UPDATE store SET Price = ? WHERE GoodID = ? AND Price = ?"
                            parameterValues = New Object() {newPrice, goodID, currentPriceIn}

                            dbOperations.ExecuteNonQuery(sql, parameterValues)
                        Case Setup.Configuration.TWorkMethod.FIFO

                            'Set the new PriceIn value to the goods table
                            sql = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                            ' Under FIFO the recipe price replaces the purchase price of the good
                            ' and of every store row of that good.
                            parameterValues = New Object() {priceIn, goodID}
                            dbOperations.ExecuteNonQuery(sql, parameterValues)

                            sql = "UPDATE store SET Price = ? WHERE GoodID = ?"
                            parameterValues = New Object() {priceIn, goodID}
                            dbOperations.ExecuteNonQuery(sql, parameterValues)
                    End Select
                Else

                    ' With lots active, only the goods price is set; store rows keep their per-lot
                    ' prices.
                    sql = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                    parameterValues = New Object() {priceIn, goodID}
                    dbOperations.ExecuteNonQuery(sql, parameterValues)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Writes every production line as an operation row inside one transaction. When
        ''' isCommitTransaction is False, the caller owns the transaction: it is neither committed
        ''' nor rolled back here.
        ''' </summary>
        Public Overrides Function Save(Optional ByVal isCommitTransaction As Boolean = True) As Boolean
            Dim hashAcct As New Hashtable
            Dim internalNo As Integer
            Dim currentRow As DataRow
            Dim operationData As OperationData
            Dim currentOperType As TOperType
            Dim productRowIndex As Integer


            Dim hashInternalNo As New Hashtable
            Try
                ' Everything below, including lot creation and price changes, belongs to this
                ' transaction, so a failure undoes it all when this method commits.
                dbOperations.BeginTransaction()

                For i As Integer = 0 To productionTable.Rows.Count - 1
                    currentRow = productionTable.Rows(i)

                    ' Lines sharing an Acct value share one document number. For example, two
                    ' lines with Acct 0 both use the number fetched for the first of them.
                    internalNo = CInt(currentRow("Acct"))
                    If Not hashAcct.Contains(internalNo) Then
                        m_docNumber = GetNextAcct(OperType)
                        hashAcct.Add(internalNo, m_docNumber)
                    Else
                        m_docNumber = CInt(hashAcct.Item(internalNo))
                    End If

                    ' Recipe lines first get their product lot stored, so GetOperationData below
                    ' reads the real LotID instead of the temporary one.
                    If CBool(productionTable.Rows(i)("IsRecipe")) Then
                        productRowIndex = CInt(productionTable.Rows(i)("ProductRowIndex"))
                        InsertNewLotsFromProduction(productRowIndex, i)
                    End If


                    ' m_operSign and m_operType are shared with base class methods and are set per
                    ' line before the operation data is built and inserted.
                    m_operSign = CInt(currentRow("Sign"))

                    Select Case m_operSign
                        Case -1
                            currentOperType = OperTypeIn
                        Case 1
                            currentOperType = OperTypeOut
                    End Select
                    m_operType = currentOperType


                    ' Built from productionTable, not from the grid, so the quantity, prices and
                    ' lot come from the prepared production line.
                    operationData = GetOperationData(productionTable.Rows(i))

                    ' Runs for every line; UpdatePrices itself ignores lines that are not recipes.
                    UpdatePrices(i)


                    ' Lines with zero or negative quantity produce no operation row and take no
                    ' source document ID.
                    If operationData.Quantity > 0 Then

                        Dim currentAcct As String = String.Format("{0}", _
                                                                  currentRow("InternalNo"))

                        ' Lines with the same InternalNo share one source document ID, fetched
                        ' from the database once per InternalNo.
                        If Not hashInternalNo.Contains(currentAcct) Then


                            DocSourceNumber(0) = GetNextSrcDocID()

                            hashInternalNo.Add(currentAcct, DocSourceNumber(0))
                        Else
                            DocSourceNumber(0) = _
                               CInt(hashInternalNo.Item(currentAcct))
                        End If

                        'Inserts new operation in "operations" table and replicates this data.
                        InsertOperationData(operationData)
                        previousSign = m_operSign
                    End If

                    ' Resets the type after each line, so the next line starts from OperTypeIn.
                    m_operType = OperTypeIn

                Next i
                ' Leaves the shared sign at -1 before UpdateStore, which runs once for the whole
                ' document after all lines are inserted.
                m_operSign = -1

                ' Applies the store changes gathered in UpdateTable by Validate, so Validate must
                ' have run before Save.
                UpdateStore()

                If IsLotsActive Then
                    ' Runs only with lots active, after the store update.
                    DeleteEmptyLots()
                End If

                ' Committing only when asked lets a caller include this save in a larger
                ' transaction.
                If isCommitTransaction Then
                    dbOperations.CommitTransaction()
                End If

                Return True
            Catch exc As ConcurrencyException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If


                'Get row index
                If exc.InnerException.Data.Count = 4 Then
                    ' The failing good and lot are read from the inner exception's Data, used only
                    ' when it holds exactly four entries. The first production line with that
                    ' GoodID supplies the name for the message.
                    Dim goodID As Integer = CInt(exc.InnerException.Data.Item("goodID"))
                    Dim lotName As String = CStr(exc.InnerException.Data.Item("lot"))
                    Dim goodName As String = String.Empty

                    For i As Integer = 0 To productionTable.Rows.Count - 1
                        If CInt(productionTable.Rows(i).Item("GoodID")) = goodID Then
                            goodName = productionTable.Rows(i).Item("Name").ToString()
                            Exit For
                        End If
                    Next
                    m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strInvalidEnoughQttyLots"), goodName, lotName)
                End If
                ' The message is set on m_invalidData, but the exception is still rethrown to the
                ' caller.
                Throw
            Catch exc As DatabaseConnectionException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If

                Throw
            Catch exc As DatabaseNoSpaceException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If

                Throw
            Catch exc As DatabaseCorruptedException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If

                Throw

            Catch exc As ReplicationIdentityRangeException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If

                Throw
            Catch exc As DatabaseTriggerMessageException
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If

                Throw
            Catch exc As Exception
                If isCommitTransaction Then
                    dbOperations.RollBackTransaction()
                End If

                Throw
            End Try
        End Function

        ''' <summary>
        ''' Initializes operations table, to which the DataGrid is bound
        ''' </summary>
        Public Overrides Sub ClearOperation()
            ' Resets the document header, grid and lot data, then starts again with one empty grid
            ' row and the current operator and location.
            ObjectID = 0
            OperatorID = 0


            m_partnerName = String.Empty
            m_objectName = String.Empty
            m_operatorName = String.Empty

            m_docNumber = 0
            DocNote = String.Empty

            OperationTable.Clear()
            UpdateTable.Clear()

            If IsLotsActive Then
                m_lotsTable.Clear()
            End If

            ' Reset before AddEmptyRow, so the fresh row is numbered from the start.
            ResetAutoIncrementColumn()

            AddEmptyRow()
            FillOperatorAndLocation(lockedObjectID, Config.ActiveUserID)
            CalculateTotal()

            ' The production tables are cleared after the grid; their views stay bound, since
            ' Clear keeps the table objects.
            rawMaterialsNotesTable.Clear()
            rawMaterialsTable.Clear()
            productionTable.Clear()

            ' Zero converted to TOperType means no source operation type.
            docSourceOperType = CType(0, TOperType)
        End Sub


        ''' <summary>
        ''' Gets operation data from the passed row.
        ''' </summary>
        ''' <param name="rowToGet">The data row to update.</param>
        ''' <returns>An instance of <see cref="Operations.operations.OperationData">
        ''' operationData</see> which containts the operation data.</returns>
        Public Overrides Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
            ' Converts a production line into the values inserted as one operation row,
            ' substituting defaults for null cells.
            Dim operationData As OperationData = New OperationData

            ' A null GoodID becomes 1, and null quantities and prices become 0.
            operationData.GoodID = CInt(IIf(IsDBNull(rowToGet.Item("GoodID")), 1, _
                                      rowToGet.Item("GoodID")))
            operationData.Quantity = CDbl(IIf(IsDBNull(rowToGet.Item("Quantity")), 0, _
                                       rowToGet.Item("Quantity")))
            operationData.PriceIn = CDbl(IIf(IsDBNull(rowToGet.Item("PriceIn")), 0, _
                                       rowToGet.Item("PriceIn")))
            operationData.PriceOut = CDbl(IIf(IsDBNull(rowToGet.Item("PriceOut")), 0, _
                                       rowToGet.Item("PriceOut")))
            ' Notes are cut to 255 characters.
            operationData.Note = Common.CommonModule.Truncate(CStr(IIf(IsDBNull(rowToGet.Item("Note")), String.Empty, rowToGet.Item("Note"))), 255)

            Dim vatIn, vatOut As Double
            ' The VAT group value is a percentage, so 20 becomes 0.2.
            Dim vatValue As Double = GetVATValueForItem(operationData.GoodID) / 100

            ' When prices include VAT, the VAT is taken out of the price; otherwise it is added on
            ' top. Example at 20%: a VAT-inclusive 120 gives 120 - 120 / 1.2 = 20, and a net 100
            ' gives 100 * 0.2 = 20.
            If m_config.VATPrice Then
                vatIn = operationData.PriceIn - operationData.PriceIn / (1 + vatValue)
                vatOut = operationData.PriceOut - operationData.PriceOut / (1 + vatValue)
            Else
                vatIn = operationData.PriceIn * vatValue
                vatOut = operationData.PriceOut * vatValue
            End If

            operationData.VATIn = vatIn
            operationData.VATOut = vatOut

            ' Production is always recorded in currency ID 1.
            operationData.CurrencyID = 1


            If IsLotsActive Then
                operationData.Lot = Common.CommonModule.Truncate(CStr(IIf(IsDBNull(rowToGet.Item("LotName")), _
                             "NA", rowToGet.Item("LotName"))), 255)
                operationData.LotID = CInt(IIf(IsDBNull(rowToGet.Item("LotID")), 1, _
                                           rowToGet.Item("LotID")))
            Else
                operationData.Lot = " "
                operationData.LotID = 1
            End If

            Return operationData
        End Function

        Private Function GetVATValueForItem(ByVal itemID As Integer) As Double
            ' Looks up the good's VAT group through goods.TaxGroup and reads it from the read-only
            ' database.
            Dim sql As String = "SELECT vatgroups.VATValue" _
                                & " FROM vatgroups, goods" _
                                & " WHERE vatgroups.ID = goods.TaxGroup" _
                                & " AND goods.ID = ?"

            Return CDbl(dbReplication.ExecuteScalar(sql, New Object() {itemID}))
        End Function

        Protected Overrides Function GetExpressionRowSum() As String
            ' Expression strings name columns of the operation grid; the row sum is valued at
            ' purchase price times the currency rate.
            Return "Quantity * CurrencyRate * PriceIn"
        End Function

        Protected Overrides Function GetExpressionPaintPrice() As String
            ' Rows whose purchase price is above the sale price match this expression and are
            ' painted.
            Return "PriceIn > PriceOut"
        End Function

        ''' <summary>
        ''' Get the sum expression for updating a given cell or to be bind to column
        ''' </summary>
        ''' <returns>The sum expression</returns>
        Protected Overrides Function GetExpressionDisplaySum() As String
            ' When purchase prices are hidden from the user, the displayed sum uses the sale price
            ' instead.
            Dim price As String
            If IsPriceInHidden Then
                price = "PriceOut"
            Else
                price = "PriceIn"
            End If

            Return String.Format("Quantity * {0}", price)
        End Function

        Protected Overrides Function GetExpressionVATSum() As String
            ' The enum member's name is used as the column name, giving "Quantity * CurrencyRate *
            ' VATIn".
            Return "Quantity * CurrencyRate * " & operations.EnVATType.VATIn.ToString
        End Function

        Protected Overrides Function GetExpressionDisplayVAT() As String
            ' Follows the same rule as GetExpressionDisplaySum: sale VAT when purchase prices are
            ' hidden, purchase VAT otherwise.
            If IsPriceInHidden Then
                Return "Quantity * " & operations.EnVATType.VATOut.ToString
            Else
                Return "Quantity * " & operations.EnVATType.VATIn.ToString
            End If

        End Function

        ''' <summary>
        ''' Gets the help file key word
        ''' </summary>
        ''' <returns>
        ''' Get the help file key word.
        ''' </returns>
        Public Overrides Function GetHelpKeyword() As String
            Return Resources.Dictionary.GetResource("strNewProductionCaption")
        End Function

        Friend Overrides Function GetSerializationFileName() As String
            Return "ProductionForm"
        End Function

        ''' <summary>
        ''' Gets the specific columns for production.
        ''' </summary>
        ''' <returns>
        ''' String array of column names.
        ''' </returns>
        Public Overrides Function GetSpecificColumns() As String()
            ' PriceIn is the only column specific to production.
            Return New String() {"PriceIn"}
        End Function

        Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
            ' Turns one production line into a StoreRow and hands it to FillUpdateTable. The
            ' signed quantity and the product row index are set the same way with or without lots.
            Dim storeRow As operations.StoreRow = New operations.StoreRow
            Dim goodId As Integer = CInt(productionTable.Rows(rowIndex)("GoodID"))
            Dim goodName As String = CStr((productionTable.Rows(rowIndex)("Name")))
            Dim sign As Integer = CInt(productionTable.Rows(rowIndex)("Sign"))
            Dim quantity As Double = CDbl(productionTable.Rows(rowIndex)("Quantity"))
            Dim storeQtty As Double = CDbl(productionTable.Rows(rowIndex)("StoreQtty"))
            Dim productRowIndex As Integer = CInt(productionTable.Rows(rowIndex)("ProductRowIndex"))

            If IsLotsActive Then
                ' With lots, the line's PriceIn is used as the lot price, along with its lot name
                ' and ID, so the lot-aware stock check in ValidateQuantity can match on them.
                Dim lotPrice As Double = CDbl(productionTable.Rows(rowIndex)("PriceIn"))
                Dim lotName As String = CStr(productionTable.Rows(rowIndex)("LotName"))
                Dim lotId As Integer = CInt(productionTable.Rows(rowIndex)("LotID"))

                storeRow.rowIndex = productRowIndex
                storeRow.objectID = ObjectID
                storeRow.goodID = goodId
                storeRow.goodName = goodName
                ' Sign decides direction; for example, Sign 1 and Quantity 2.5 give +2.5.
                storeRow.qttyToUpdate = sign * quantity
                storeRow.lotName = lotName
                storeRow.lotPrice = lotPrice
                storeRow.lotID = lotId
                storeRow.storeQtty = storeQtty
                storeRow.GoodType = CType(productionTable.Rows(rowIndex)("GoodType"), Common.CommonModule.GoodType)

                FillUpdateTable(storeRow)
            Else
                storeRow.rowIndex = productRowIndex
                storeRow.objectID = ObjectID
                storeRow.goodID = goodId
                storeRow.goodName = goodName
                storeRow.qttyToUpdate = sign * quantity
                storeRow.storeQtty = storeQtty
                storeRow.GoodType = CType(productionTable.Rows(rowIndex)("GoodType"), Common.CommonModule.GoodType)

                FillUpdateTable(storeRow)
            End If

        End Sub

        Protected Overrides Function GetExceptionBaseColumns() As String()
            ' Currency is excluded from the base columns for production.
            Return New String() {"Currency"}
        End Function
        
        ''' <summary>
        ''' Gets the non-editable columns for inventory transaction.
        ''' </summary>
        ''' <returns>The array containing the column names.</returns>
        Public Overrides Function GetReadOnlyColumns() As String()
            ' PriceIn is read-only in the grid because production prices are calculated, not typed
            ' in.
            Return New String() {"Code", "Barcode1", "Catalog1", _
                                 "RowNumber", "DisplaySum", "PriceIn", "StoreQuantity"}
        End Function

        Public Overrides Function GetDefaultLot() As String
            ' Same lot name GetOperationData substitutes for a null LotName.
            Return "NA"
        End Function

        ''' <summary>
        ''' Gets the specified recipe price.
        ''' </summary>
        ''' <param name="goodID">The now reprocessed product ID. </param>
        ''' <returns>
        ''' The value of Price field of a given recipe.
        ''' </returns>
        Public Function GetRecipePriceIn(ByVal goodID As Integer) As Double
            ' Returns the PriceIn of the first recipe line for the good. For example, with two
            ' recipe lines for good 7 priced 4.0 and 5.0, the first one in view order gives 4.0.
            Dim dv As New DataView(productionTable)
            dv.RowFilter = "GoodID = " & goodID & " AND IsRecipe = TRUE"
            If dv.Count > 0 Then
                Return CDbl(dv.Item(0)("PriceIn"))
            Else
                ' -1 means no recipe line exists for the good, which cannot be confused with a
                ' real zero price.
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Used for updating products and their components
        ''' </summary>
        Protected Structure THelperUpdateProduction
            Public ProductID As Integer
            Public MaterialName As String
            Public RemainingQtty As Double
            Public skipRemaining As Boolean
            Public GoodType As Common.CommonModule.GoodType
        End Structure

    End Class
End Namespace
