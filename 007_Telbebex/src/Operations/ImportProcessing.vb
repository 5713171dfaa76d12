' Spreads an extra expense amount over the rows of an incoming document and writes the resulting
' purchase prices back to goods and store. Loaded rows get PriceIn zeroed. CalculateExpensesByQtty
' or CalculateExpensesByAmount then pick a delegate that CalculateByRows applies to every row,
' storing the per-unit share in PriceIn beside the untouched OriginalPriceIn before CalculateTotal
' runs. UpdatePrices later combines the recalculated share and original price per base unit and,
' depending on lot tracking and the work method, averages or overwrites the stored prices.
Imports Telbebex.Common.CommonModule

Namespace Operations
    ''' <summary>
    ''' Класс, предназначенный для переписывания меняющихся в будущем поведений.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ImportProcessing : Inherits ReceiveDebitNote

        ''' <summary>
        ''' Holds the account selection supplied through ReceivedInvoiceAccounts; the property
        ''' stores and returns the same array reference.
        ''' </summary>
        Private m_receivedInvoiceAccounts As SelectedAccountDetails()

        ''' <summary>
        ''' Shared signature for the two distribution rules. Each returns an extra cost per unit and
        ''' ignores the arguments it does not need.
        ''' </summary>
        Public Delegate Function CalculateExpensesDelegate(amountToAdd As Double, qttyAmount As Double, docAmount As Double,
                                                           unitQtty As Double, basePrice As Double) As Double

#Region "Constructors"

        ''' <summary>
        ''' Конструктор класса
        ''' </summary>
        ''' <param name="dbApp">Соединения с базой данных на сервере</param>
        ''' <param name="dbRepl">Соединения с базой данных на клиенте</param>
        ''' <param name="cfg">Основные глобальные величины программы</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal cfg As Setup.Configuration)
            ' Passes True as the last base argument, then sets the import-processing flag and
            ' marks the purchase price as relevant for this operation.
            MyBase.New(dbApp, dbRepl, cfg, True)

            ' ReSharper disable once DoNotCallOverridableMethodsInConstructor
            m_isImportProcessing = True
            ' ReSharper disable once DoNotCallOverridableMethodsInConstructor
            operOptions.PurchasePriceMatters = True
        End Sub

#End Region

        ''' <summary>
        ''' Overloads the base OperationTable and forwards both get and set to it, so both names
        ''' reach the same table.
        ''' </summary>
        Public Overloads Property OperationTable() As DataTable
            Set(ByVal value As DataTable)
                MyBase.OperationTable = value
            End Set
            Get
                Return MyBase.OperationTable
            End Get
        End Property

        Public Property ReceivedInvoiceAccounts() As SelectedAccountDetails()
            Get
                Return m_receivedInvoiceAccounts
            End Get
            Set(value As SelectedAccountDetails())
                m_receivedInvoiceAccounts = value
            End Set
        End Property

#Region "Анализ и подготовка к работе"

        Public Overrides Function GetHelpKeyword() As String
            Return Resources.Dictionary.GetResource("mnuOperManagementImportProcessing.Text")
        End Function

        Public Overrides Function GetFormText() As String
            Return Resources.Dictionary.GetResource("strInvoices")
        End Function

        Public Overrides Function GetCaptionText() As String
            Return Resources.Dictionary.GetResource("mnuOperManagementImportProcessing.Text")
        End Function

        Public Overrides Function GetSpecificColumns() As String()
            Return New String() {"BasePrice", "CalculatedPrice"}
        End Function

        Public Overrides Function GetReadOnlyColumns() As String()
            Dim lst As New List(Of String)
            ' Quantity, BasePrice and PriceIn are locked along with the identity columns, so row
            ' prices change through the expense distribution rather than by typing.
            lst.AddRange({"Code", "Name", "Barcode1", "Catalog1", "Quantity", "BasePrice", "PriceIn", "RowNumber", "DisplaySum"})

            If IsLotsActive Then
                lst.Add("LotName")
            End If
            Return lst.ToArray
        End Function

        Protected Overrides Function GetExceptionBaseColumns() As String()
            Return New String() {"Measure"}
        End Function

        Protected Overrides Sub PatchDataLoading(dataRowToPatch As DataRow)
            ' Every loaded row starts with zero extra cost, so a distribution computes PriceIn
            ' from scratch while OriginalPriceIn keeps the base price.
            dataRowToPatch.Item("PriceIn") = 0
        End Sub

#End Region

#Region "Обновление цен"

        Protected Overrides Sub UpdatePrices(rowIndex As Integer)
            Dim sqlQuery As String
            Dim params As Object()
            Dim goodID As Integer
            Dim credit As Double
            Dim newPriceIn As Double
            Dim newPriceIn2 As Double
            Dim currentPrice As Double
            Dim additionalExpense As Double
            Dim ratio As Double
            Dim priceInTotal As Object
            Dim currentQuantity As Double
            Dim currencyRate As Double
            Dim operationQuantity As Double

            Try
                ' Only new, copied and transformed documents update prices; any other state leaves
                ' goods and store untouched.
                Select Case OperState
                    Case TOperationState.New, TOperationState.Copy,
                    TOperationState.Transformation
                        ratio = OperationTable.Rows(rowIndex)("Ratio")
                        currencyRate = OperationTable.Rows(rowIndex)("CurrencyRate")
                        goodID = OperationTable.Rows(rowIndex)("GoodID")
                        credit = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * ratio
                        additionalExpense = OperationTable.Rows(rowIndex)("Discount")
                        ' The distributed share and the original price both go through
                        ' RecalculatePrice with the row's currency rate and Discount, then are
                        ' divided by Ratio to give values per base unit.
                        newPriceIn = RecalculatePrice(OperationTable.Rows(rowIndex)("PriceIn"), currencyRate,
                                              additionalExpense)
                        newPriceIn = newPriceIn / ratio
                        newPriceIn2 = RecalculatePrice(OperationTable.Rows(rowIndex)("OriginalPriceIn"), currencyRate,
                                               additionalExpense)
                        newPriceIn2 = newPriceIn2 / ratio

                        operationQuantity = credit

                        ' In by-sum mode the incoming quantity is left out of the average's
                        ' divisor, while credit still enters the numerator.
                        If m_isBySum Then
                            operationQuantity = 0
                        End If

                        If Not IsLotsActive Then
                            Select Case lotWorkType
                                Case Setup.Configuration.TWorkMethod.Weighted
                                    sqlQuery = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                                    params = New Object() {goodID}
                                    priceInTotal = dbOperations.ExecuteScalar(sqlQuery, params)

                                    If IsDBNull(priceInTotal) Then
                                        currentQuantity = 0
                                    Else
                                        currentQuantity = priceInTotal
                                    End If

                                    sqlQuery = "SELECT PriceIn FROM goods WHERE ID = ?"
                                    params = New Object() {goodID}
                                    currentPrice = dbOperations.ExecuteScalar(sqlQuery, params)

                                    Dim newAverageCost As Double

                                    ' Weighted average of current stock and the incoming share.
                                    ' Stock 10 at price 5 plus credit 4 at share 2 gives (50 + 8)
                                    ' / 14 ≈ 4.14, or (50 + 8) / 10 = 5.8 when operationQuantity
                                    ' is 0. With no positive stock the price becomes share plus
                                    ' original price.
                                    If currentQuantity + credit <> 0 And currentQuantity > 0 Then

                                        newAverageCost = currentQuantity * currentPrice
                                        newAverageCost += credit * newPriceIn
                                        newAverageCost /= currentQuantity + operationQuantity

                                    Else
                                        newAverageCost = newPriceIn + newPriceIn2
                                    End If

                                    ' The PriceIn = ? condition updates the good only if its price
                                    ' still equals the value just read; likewise, only store rows
                                    ' at that old price are changed.
                                    sqlQuery = "UPDATE goods SET PriceIn = ? WHERE ID = ? AND " &
                                       "PriceIn = ?"
                                    params = New Object() {newAverageCost, goodID, currentPrice}
                                    dbOperations.ExecuteNonQuery(sqlQuery, params)

                                    sqlQuery = "UPDATE store SET Price = ? WHERE GoodID = ? " &
                      "AND Price = ?"
                                    params = New Object() {newAverageCost, goodID, currentPrice}
                                    dbOperations.ExecuteNonQuery(sqlQuery, params)
                                ' Last sets the extra cost plus the original price on the good and
                                ' on all of its store rows, without averaging.
                                Case Setup.Configuration.TWorkMethod.Last
                                    sqlQuery = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                                    params = New Object() {newPriceIn + newPriceIn2, goodID}
                                    dbOperations.ExecuteNonQuery(sqlQuery, params)

                                    sqlQuery = "UPDATE store SET Price = ? WHERE GoodID = ?"
                                    params = New Object() {newPriceIn + newPriceIn2, goodID}
                                    dbOperations.ExecuteNonQuery(sqlQuery, params)
                            End Select
                        Else
                            ' With lots active only the good's purchase price is overwritten;
                            ' store rows keep their lot prices.
                            sqlQuery = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                            params = New Object() {newPriceIn + newPriceIn2, goodID}
                            dbOperations.ExecuteNonQuery(sqlQuery, params)
                        End If
                End Select
            Catch ex As Exception
                ' The error is shown to the user and then rethrown, so callers still see the
                ' failure.
                Controls.ErrorReport.ShowError(ex, "ImportProcessing.UpdatePrices", Resources.Dictionary.GetResource(
                                   "UpdatePrices"))
                Throw ex
            End Try
        End Sub

        Public Sub CalculateExpensesByQtty(amountToAdd As Double)
            Dim calculationFunction As New CalculateExpensesDelegate(AddressOf CalculateByQtty)
            CalculateByRows(calculationFunction, amountToAdd)
        End Sub

        Public Sub CalculateExpensesByAmount(amountToAdd As Double)
            Dim calculationFunction As New CalculateExpensesDelegate(AddressOf CalculateByAmount)
            CalculateByRows(calculationFunction, amountToAdd)
        End Sub

        Private Sub CalculateByRows(calc As CalculateExpensesDelegate, amountToAdd As Double)
            Dim totalDocumentAmount As Double = 0
            Dim totalQttyAmount As Double
            ' Totals over all rows are computed once before any row changes. The quantity total
            ' feeds the by-quantity rule, and the sum of Quantity × OriginalPriceIn feeds the
            ' by-amount rule.
            totalQttyAmount = OperationTable.Compute("SUM(Quantity)", String.Empty)
            For Each row As DataRow In OperationTable.Rows()
                totalDocumentAmount += CDbl(row("Quantity")) * CDbl(row("OriginalPriceIn"))
            Next
            For Each row As DataRow In OperationTable.Rows()
                ' Each row's PriceIn is overwritten, not added to, so calling again with a new
                ' amount replaces the previous distribution.
                row("PriceIn") = calc(amountToAdd, totalQttyAmount, totalDocumentAmount, row("Quantity"), row("OriginalPriceIn"))
            Next
            CalculateTotal()
        End Sub

        Private Function CalculateByQtty(amountToAdd As Double, qttyAmount As Double, docAmount As Double,
                                                unitQtty As Double, basePrice As Double) As Double
            ' Zero totals, quantity or amount give no share instead of dividing by zero.
            If qttyAmount = 0 Or unitQtty = 0 Or amountToAdd = 0 Or unitQtty = 0 Then
                Return 0
            End If

            ' Gives an equal amount per unit across the document, amountToAdd / qttyAmount: 100
            ' over rows of 2 and 3 units gives 20 per unit in both.
            Return unitQtty / qttyAmount * amountToAdd / unitQtty
        End Function

        Private Function CalculateByAmount(amountToAdd As Double, qttyAmount As Double, docAmount As Double,
                                                  unitQtty As Double, basePrice As Double) As Double
            Dim totalPriceAmount As Double = unitQtty * basePrice
            If totalPriceAmount = 0 Or docAmount = 0 Or amountToAdd = 0 Or unitQtty = 0 Then
                Return 0
            End If

            ' Share proportional to the row's value at original price, divided back to per unit.
            ' Rows 2 × 10 and 3 × 20 (total 80) with 100 to add give 20/80*100/2 = 12.5 and
            ' 60/80*100/3 = 25, which sum back to 100 over all units.
            Return totalPriceAmount / docAmount * amountToAdd / unitQtty
        End Function

#End Region

    End Class

End Namespace
