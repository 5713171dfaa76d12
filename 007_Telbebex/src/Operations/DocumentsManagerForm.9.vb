' Holds a three-level restriction enum for DocumentsManagerForm and the ReceiveCreditNote
' operation, which takes credit notes onto the balance either by quantity or by sum. The
' constructor fixes the operation type, the stock sign and the grid options, and stores m_isBySum,
' which later steers the help keyword, FillQuantity and UpdatePrices. Grid totals come from
' expression strings over the row columns. FillQuantity turns each row into store update records
' passed to FillUpdateTable. UpdatePrices writes new input prices to the goods and store tables,
' using two helpers that total earlier rows of the same good.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Operations
Partial Public Class DocumentsManagerForm
    Inherits MIForm

    ''' <summary>
    ''' The numeric values rise with the strength of the restriction, from 0 for an unrestricted
    ''' element to 2 for an unavailable one.
    ''' </summary>
    Private Enum ObjectRestrict
        None = 0     'Отображение элемента
        Hide = 1     'Отображение элемента с ограничением
        Forbidden = 2     'Отображение недоступного элемента
    End Enum

End Class

''' <summary>
''' Форма "Прием кредитных заявок (записок) на баланс"
''' </summary>
Public Class ReceiveCreditNote
    Inherits operations

    ''' <summary>
    ''' True when the note is taken by sum rather than by quantity. It is set by the constructor or
    ''' by BySum, and read by GetHelpKeyword, FillQuantity and UpdatePrices.
    ''' </summary>
    Private m_isBySum As Boolean


#Region " Конструктор "
    ''' <summary>
    ''' Opens the operation in quantity mode, the same as passing bySum = False to the full
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal currentConfig As Setup.Configuration)
        MyClass.New(dbApp, dbRepl, currentConfig, False)
    End Sub

    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, _
           ByVal currentConfig As Setup.Configuration, ByVal bySum As Boolean)
        MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceIn)
        Dim bySumTruePostCondition As Boolean = True
        'Операция открывается по умолчанию в нормальном режиме:
        m_operType = TOperType.ReceivedCreditNote

        ' bySumTruePostCondition is the constant True, so this Select works as an If/Else on
        ' bySum: quantity mode gets m_operSign = -1 and by-sum mode gets 0.
        Select Case bySum
            Case False
                m_operSign = -1
            Case bySumTruePostCondition
                m_operSign = 0
        End Select
        ' Lots are split only when lot tracking is active. Lot cells stay read-only in both cases.
        operOptions.SplitLots = Me.IsLotsActive
        operOptions.ReadOnlyLots = True
        operOptions.PaintQtty = False
        operOptions.HasPayment = True

        m_isBySum = bySum
    End Sub
#End Region


#Region " Методы перекрытия базового класса "
    ''' <summary>
    ''' Выполняет формирование заголовка окна формы документа в зависимости от состояния
    ''' </summary>
    ''' <returns>Строка заголовка окна формы</returns>
    Public Overrides Function GetCaptionText() As String
        ' New, Copy and every other state share the plain title; only Edit adds the document
        ' number and date.
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                Return Dictionary.GetResource("strReceiveCreditNote")
            Case TOperationState.Edit
                ' The number is zero-padded to ten digits and the date uses the short pattern "d"
                ' of SystemDTFI, so number 42 renders as 0000000042 after the strNo text.
                Return Dictionary.GetResource("strEditReceivedCreditNoteCaption") & " " & Dictionary.GetResource("strNo") & Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", SystemDTFI)
            Case Else
                Return Dictionary.GetResource("strReceiveCreditNote")
        End Select
    End Function

    Friend Overrides Function GetSerializationFileName() As String
        ' A fixed name, the same for by-quantity and by-sum instances and for every state.
        Return "ReceiveCreditNoteForm"
    End Function

    Public Overrides Function GetFormText() As String
        Return Dictionary.GetResource("strCreditNotesGeneral")
    End Function

    ''' <summary>
    ''' Устанавливает ключевое слово для раздела справки
    ''' </summary>
    ''' <returns>Ключевое слово раздела справки</returns>
    Public Overrides Function GetHelpKeyword() As String
        ' Edit always gets the edit-help keyword. New, Copy and all other states choose the by-sum
        ' or by-quantity keyword from m_isBySum.
        Select Case OperState
            Case TOperationState.New, TOperationState.Copy
                If m_isBySum Then
                    Return Dictionary.GetResource("strReceiveCreditNoteBySum")
                Else
                    Return Dictionary.GetResource("strReceiveCreditNote")
                End If
            Case TOperationState.Edit
                Return Dictionary.GetResource("strHelpEditReceivedCreditNotes")
            Case Else
                If m_isBySum Then
                    Return Dictionary.GetResource("strReceiveCreditNoteBySum")
                Else
                    Return Dictionary.GetResource("strReceiveCreditNote")
                End If
        End Select
    End Function

    ''' <summary>
    ''' Устанавливает вид операции - По сумме или по количеству
    ''' </summary>
    Public WriteOnly Property BySum() As Boolean
        Set(ByVal value As Boolean)
            ' Only setting True changes m_operSign, to 0 as the constructor does for by-sum;
            ' setting False leaves m_operSign untouched.
            m_isBySum = value

            If m_isBySum Then
                m_operSign = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Возвращает строку выражения для "Всего" по строке
    ''' </summary>
    Protected Overrides Function GetExpressionDisplaySum() As String
        Dim priceField As String
        ' When IsPriceInHidden is set, the displayed total is built on PriceOut instead of
        ' PriceIn.
        If IsPriceInHidden Then
            priceField = "PriceOut"
        Else
            priceField = "PriceIn"
        End If

        ' The chosen column is inserted at every {0}. In the first mode, Quantity 3, price 200 and
        ' Discount 10 give 3 * (200 - 20) = 540. In the second mode the discount is taken out of a
        ' price that already contains it: price 110 with Discount 10 gives 110 - 110 * 10 / 110 =
        ' 100 per unit. Any other method ignores Discount.
        Select Case discountMode
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                Return String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", priceField)
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", priceField)
            Case Else
                Return String.Format("Quantity * {0}", priceField)
        End Select
    End Function

    ''' <summary>
    ''' Возвращает строку выражения для "Всего НДС в цене" по строке
    ''' </summary>
    Protected Overrides Function GetExpressionDisplayVAT() As String
        ' Uses the same price side as GetExpressionDisplaySum; the enum member name, VATOut or
        ' VATIn, serves as the column name in the expression.
        If IsPriceInHidden Then
            Return "Quantity * " & EnVATType.VATOut.ToString()
        Else
            Return "Quantity * " & EnVATType.VATIn.ToString()
        End If
    End Function

    ''' <summary>
    ''' Возвращает строку выражения для раскраски цены по строке
    ''' </summary>
    Protected Overrides Function GetExpressionPaintPrice() As String
        ' The highlighting condition holds for zero and for positive PriceIn.
        Return "PriceIn >= 0"
    End Function

    ''' <summary>
    ''' Возвращает строку выражения для "Сумма" по строке
    ''' </summary>
    Protected Overrides Function GetExpressionRowSum() As String
        ' Uses the same discount formulas as GetExpressionDisplaySum, but always on PriceIn and
        ' scaled by CurrencyRate. Example: Quantity 2, CurrencyRate 3, PriceIn 110 and Discount 10
        ' in the second mode give 2 * 3 * 100 = 600.
        Select Case discountMode
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                Return "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / 100)))"
            Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                Return "Quantity * CurrencyRate * (PriceIn - (PriceIn * (Discount / (100 + Discount))))"
            Case Else
                Return "Quantity * CurrencyRate * PriceIn"
        End Select
    End Function

    ''' <summary>
    ''' Возвращает строку выражения для "НДС в сумме" по строке
    ''' </summary>
    Protected Overrides Function GetExpressionVATSum() As String
        ' Unlike GetExpressionDisplayVAT, this always uses the VATIn column whatever
        ' IsPriceInHidden says, and it applies CurrencyRate.
        Return "Quantity * CurrencyRate * " & EnVATType.VATIn.ToString()
    End Function

    ''' <summary>
    ''' Возвращает массив "специфических" столбцов: Цена, Скидка
    ''' </summary>
    Public Overrides Function GetSpecificColumns() As String()
        Return New String() {"PriceIn", "Discount"}
    End Function

    ''' <summary>
    ''' Возвращает столбцы, которые необходимо сделать недоступными для редактирования
    ''' </summary>
    Public Overrides Function GetReadOnlyColumns() As String()
        ' Six identity and computed columns are always locked. LotName is added only when lots are
        ' active, giving seven.
        Dim readOnlyColumns As New List(Of String)
        readOnlyColumns.AddRange(
            {"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "StoreQuantity"})
        If (Me.IsLotsActive) Then
            readOnlyColumns.Add("LotName")
        End If
        Return readOnlyColumns.ToArray()
    End Function

    ''' <summary>
    ''' Проверяет наличие товара на складе и формирует таблицу для обновления
    ''' </summary>
    ''' <param name="rowIndex">Номер строки в операции</param>
    Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)
        ' In by-sum mode no stock quantities move, so the update table is emptied and
        ' FillUpdateTable is never called.
        If m_isBySum Then
            UpdateTable.Rows.Clear()
            Return
        End If

        Dim opQty As Double     'количество в документе
        'Код товара в текущей строке
        Dim newGoodID, oldGoodID As Integer
        ' Наименование товара и количество в единицах
        Dim newName, oldName As String
        Dim oldQty As Double
        Dim removeRecord, addRecord As StoreRow
        Dim currentStoreQtty As Double

        Dim oldQuantity As Double 'Пустое кол-во
        Dim currentRatio As Double     'Ratio для приведения количества к заданию в ед.изм, а не в упаковках

        addRecord = New StoreRow
        newGoodID = CInt(OperationTable.Rows(rowIndex)("GoodID"))
        newName = CStr(OperationTable.Rows(rowIndex)("Name"))
        currentRatio = CDbl(OperationTable.Rows(rowIndex)("Ratio"))

        oldQty = 0
        ' Quantities are converted to base units by Ratio before any comparison; for example,
        ' Quantity 2 with Ratio 12 gives 24.
        opQty = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * currentRatio
        currentStoreQtty = CDbl(OperationTable.Rows(rowIndex)("StoreQuantity"))
        ' Each branch emits at most one remove record, carrying the positive original quantity at
        ' originalObjectID, and always one add record carrying the negated oldQuantity at the
        ' current ObjectID.
        If Not IsLotsActive Then ' режим без партий

            Select Case OperationTable.Rows(rowIndex).RowState 'функция состояния строки

                ' A new row moves its whole quantity.
                Case DataRowState.Added

                    oldQuantity = opQty

                ' For a modified row in Edit state, a change of object or good reverses the old
                ' entry in full and applies the new one in full; otherwise only the difference
                ' moves. With the same good, Quantity 5 changed to 8 at Ratio 1 gives oldQuantity
                ' 3 and an add record of -3. A changed good gives +5 for the old good and -8 for
                ' the new one. Outside Edit, oldQuantity stays 0.
                Case DataRowState.Modified

                    'Определяем шифр и наименование старого товара строки
                    oldGoodID = CInt(OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))
                    oldName = CStr(OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))
                    oldQty = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))

                    If m_operState = TOperationState.Edit Then

                        If ((originalObjectID <> ObjectID) OrElse _
                            (newGoodID <> oldGoodID)) Then

                            removeRecord.rowIndex = rowIndex
                            removeRecord.objectID = originalObjectID
                            removeRecord.goodID = oldGoodID
                            removeRecord.goodName = oldName
                            removeRecord.qttyToUpdate = oldQty
                            removeRecord.storeQtty = currentStoreQtty
                            removeRecord.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original))

                            FillUpdateTable(removeRecord)

                            oldQuantity = opQty
                        Else
                            oldQuantity = opQty - oldQty
                        End If
                    End If

                ' An unchanged row matters only when the document's object changed during Edit:
                ' the same good and quantity are then moved from originalObjectID to ObjectID.
                ' Otherwise oldQuantity stays 0.
                Case DataRowState.Unchanged

                    If (m_operState = TOperationState.Edit AndAlso originalObjectID <> ObjectID) Then

                        removeRecord.rowIndex = rowIndex
                        removeRecord.objectID = originalObjectID
                        removeRecord.goodID = newGoodID
                        removeRecord.goodName = newName
                        removeRecord.qttyToUpdate = opQty
                        removeRecord.storeQtty = currentStoreQtty
                        removeRecord.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))

                        FillUpdateTable(removeRecord)

                        oldQuantity = opQty
                    End If

            End Select

            'добавляем количество (-)
            addRecord.rowIndex = rowIndex
            addRecord.objectID = ObjectID
            addRecord.goodID = newGoodID
            addRecord.goodName = newName
            ' The add record goes to FillUpdateTable even when oldQuantity is 0.
            addRecord.qttyToUpdate = -oldQuantity
            addRecord.storeQtty = currentStoreQtty
            addRecord.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))

            FillUpdateTable(addRecord)


        Else  ' режим с партиями
            Dim newPrice As Double 'цена текущей партии

            Dim newLot As String 'текущая партия
            Dim newLotID As Integer 'код текущей партии
            Dim oldLot As String
            Dim oldLotPrice As Double 'цена старой партии
            Dim oldLotID As Integer 'код старой партии
            ' Lot prices are compared per base unit. PriceIn is divided by Ratio unless Ratio is
            ' 0, in which case PriceIn is used as is. For example, PriceIn 120 with Ratio 12 gives
            ' 10.
            If CDbl(OperationTable.Rows(rowIndex)("Ratio")) <> 0 Then
                newPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn")) / CDbl(OperationTable.Rows(rowIndex)("Ratio"))
            Else
                newPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn"))
            End If
            newLot = CStr(OperationTable.Rows(rowIndex)("LotName"))
            newLotID = CInt(OperationTable.Rows(rowIndex)("LotID"))
            ' This is only a default; the Modified case, the one place oldLotPrice is read,
            ' overwrites it from the original row version.
            oldLotPrice = newPrice


            Select Case OperationTable.Rows(rowIndex).RowState 'функция состояния строки

                Case DataRowState.Added

                    oldQuantity = opQty

                Case DataRowState.Modified

                    'Определяем шифр и наименование старого товара строки
                    oldGoodID = CInt(OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original))
                    oldName = CStr(OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original))
                    oldQty = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                    oldLot = CStr(OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original))
                    oldLotPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original))
                    ' The original price is reduced with the original Ratio under the same
                    ' zero-Ratio rule, so both prices in the comparison below are in the same
                    ' unit.
                    If CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original)) <> 0 Then
                        oldLotPrice = oldLotPrice / CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                    End If
                    oldLotID = CInt(OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original))

                    If m_operState = TOperationState.Edit Then

                        ' Besides object and good, any change of lot name, lot ID or per-unit
                        ' price reverses the old lot entry in full. Otherwise only the quantity
                        ' difference moves within the same lot.
                        If ((originalObjectID <> ObjectID) OrElse _
                            (newGoodID <> oldGoodID) OrElse _
                            (oldLot <> newLot) OrElse _
                            (oldLotPrice <> newPrice) OrElse _
                            (oldLotID <> newLotID)) Then


                            removeRecord.rowIndex = rowIndex
                            removeRecord.objectID = originalObjectID
                            removeRecord.goodID = oldGoodID
                            removeRecord.goodName = oldName
                            removeRecord.qttyToUpdate = oldQty
                            removeRecord.lotName = oldLot
                            removeRecord.lotPrice = oldLotPrice
                            removeRecord.lotID = oldLotID
                            removeRecord.storeQtty = currentStoreQtty
                            removeRecord.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original))

                            FillUpdateTable(removeRecord)

                            oldQuantity = opQty
                        Else
                            oldQuantity = opQty - oldQty
                        End If

                    End If


                ' As in the no-lot branch, moves the unchanged row, with its current lot details,
                ' from originalObjectID to ObjectID.
                Case DataRowState.Unchanged

                    If (m_operState = TOperationState.Edit AndAlso originalObjectID <> ObjectID) Then

                        removeRecord.rowIndex = rowIndex
                        removeRecord.objectID = originalObjectID
                        removeRecord.goodID = newGoodID
                        removeRecord.goodName = newName
                        removeRecord.qttyToUpdate = opQty
                        removeRecord.lotName = newLot
                        removeRecord.lotPrice = newPrice
                        removeRecord.lotID = newLotID
                        removeRecord.storeQtty = currentStoreQtty
                        removeRecord.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))


                        FillUpdateTable(removeRecord)
                        oldQuantity = opQty

                    End If

            End Select
            'добавляем (-) количество и партию (приход)
            addRecord.rowIndex = rowIndex
            addRecord.objectID = ObjectID
            addRecord.goodID = newGoodID
            addRecord.goodName = newName
            addRecord.qttyToUpdate = -oldQuantity
            addRecord.lotName = newLot
            addRecord.lotPrice = newPrice
            addRecord.lotID = newLotID
            addRecord.storeQtty = currentStoreQtty
            addRecord.GoodType = CInt(OperationTable.Rows(rowIndex)("GoodType"))

            FillUpdateTable(addRecord)

        End If
    End Sub

    ''' <summary>
    ''' Обновляет строку входной цены.
    ''' </summary>
    ''' <param name="rowIndex">Номер строки в операции</param>
    Protected Overrides Sub UpdatePrices(ByVal rowIndex As Integer)
        Dim query As String
        Dim params() As Object

        Dim ratio As Double = CDbl(OperationTable.Rows(rowIndex)("Ratio"))
        Dim rate As Double = CDbl(OperationTable.Rows(rowIndex)("CurrencyRate"))
        Dim goodID As Integer = CInt(OperationTable.Rows(rowIndex)("GoodID"))

        ' quantity is in base units, and price below is also divided by ratio, so both refer to
        ' the same unit.
        Dim quantity As Double = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * ratio

        Dim discount As Double = CDbl(OperationTable.Rows(rowIndex)("Discount"))

        Dim price As Double
        ' The value RecalculatePrice returns for PriceIn, CurrencyRate and Discount is divided by
        ' ratio to get the per-base-unit price that gets written back.
        price = RecalculatePrice(CDbl(OperationTable.Rows(rowIndex)("PriceIn")),
                                     rate, discount)
        price = price / ratio

        Dim outPrice As Double = 0
        outPrice = CDbl(OperationTable.Rows(rowIndex)("PriceOut")) / ratio

        ' cost is the quantity that leaves stock in the average-price formula. In by-sum mode it
        ' is 0, so the stock quantity counts as unchanged while its value still drops by quantity
        ' * price.
        Dim cost As Double = quantity

        If m_isBySum Then
            cost = 0
        End If

        If Not IsLotsActive Then ' режим без партий

            ' Only Weighted and Last have branches; any other work method leaves prices untouched.
            Select Case lotWorkType

                Case Setup.Configuration.TWorkMethod.Weighted ' режим Weighted
                    query = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
                    params = New Object() {goodID}
                    Dim storeQtty As Object = Me.dbOperations.ExecuteScalar(query, params)

                    Dim storeSum As Double
                    ' SUM over no rows yields NULL, which arrives as DBNull and counts as zero
                    ' stock.
                    If IsDBNull(storeQtty) Then
                        storeSum = CDbl(0)
                    Else
                        storeSum = CDbl(storeQtty)
                    End If

                    Dim inSum As Double
                    ' Earlier rows of the same good are counted. The helpers return values based
                    ' on raw Quantity, and both are scaled here by the current row's ratio.
                    inSum = GoodSumInOperation(rowIndex, goodID) * ratio

                    Dim inQtty As Double
                    inQtty = GoodQttyInOperation(rowIndex, goodID) * ratio

                    Dim oldPrice As Double ' цена товара до обновления
                    query = "SELECT PriceIn FROM goods WHERE ID = ?"
                    params = New Object() {goodID}
                    oldPrice = CDbl(Me.dbOperations.ExecuteScalar(query, params))

                    Dim idealPrice As Double  ' новая цена, при условии, что будет обнулено все 
                    ' Recomputes the weighted average over what stays in stock. With stock 10 at
                    ' oldPrice 50, no earlier rows, and quantity 4 at price 20: 500 - 80 = 420
                    ' over 10 - 4 = 6 units gives 70. In by-sum mode cost is 0, so 420 is spread
                    ' over all 10 units, giving 42. A remaining value below cost * price sets the
                    ' price to 0. If no stock remains, or stock plus earlier rows is not positive,
                    ' the row's own price is used.
                    If (storeSum - cost - inQtty <> 0 And storeSum + inQtty > 0) Then

                        idealPrice = storeSum * oldPrice
                        idealPrice -= inSum
                        If idealPrice >= cost * price Then
                            idealPrice -= (quantity * price)
                            idealPrice /= (storeSum - cost - inQtty)
                        Else
                            idealPrice = 0
                        End If
                    Else
                        idealPrice = price
                    End If

                    'обновляем входную цену товара
                    query = "UPDATE goods SET PriceIn = ? WHERE ID = ? AND PriceIn = ?"
                    params = New Object() {idealPrice, goodID, oldPrice}
                    Me.dbOperations.ExecuteNonQuery(query, params)

                    'обновляем входную цену товара на остатке
                    query = "UPDATE store SET Price = ? WHERE GoodID = ? AND Price = ?"
                    params = New Object() {idealPrice, goodID, oldPrice}
                    Me.dbOperations.ExecuteNonQuery(query, params)

                Case Setup.Configuration.TWorkMethod.Last ' режим Last

                    'обновляем входную цену товара
                    query = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
                    params = New Object() {price, goodID}
                    Me.dbOperations.ExecuteNonQuery(query, params)

                    'обновляем входную цену товара на остатке
                    query = "UPDATE store SET Price = ? WHERE GoodID = ?"
                    params = New Object() {price, goodID}
                    Me.dbOperations.ExecuteNonQuery(query, params)
            End Select

        Else '     режим с партиями

            'обновляем входную цену товара
            query = "UPDATE goods SET PriceIn = ? WHERE ID = ?"
            params = New Object() {price, goodID}
            Me.dbOperations.ExecuteNonQuery(query, params)

        End If


    End Sub

    ''' <summary>
    ''' Возвращает сумму товара во всем документе до указанной строки.
    ''' </summary>
    ''' <param name="index">Индекс текущей строки</param>
    ''' <param name="goodID">Код товара</param>
    ''' <returns>Сумма товара до текущей строки</returns>
    Private Function GoodSumInOperation(ByVal index As Integer, ByVal goodID As Integer) As Double

        Dim inSum As Double = 0
        Dim inQtty As Double
        Dim inPrice As Double
        Dim currentRate As Double
        Dim discountInRow As Integer = 0
        ' Totals Quantity times the recalculated price over rows before index that have the same
        ' GoodID, so index 0 gives 0. discountInRow is always 0, so row discounts do not enter the
        ' sum, and Quantity is not scaled by Ratio here.
        If index > 0 Then

            For rowIndex As Integer = 0 To index - 1

                If CInt(OperationTable.Rows(rowIndex)("GoodID")) = goodID Then

                    inQtty = CDbl(OperationTable.Rows(rowIndex)("Quantity"))
                    inPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn"))
                    currentRate = CDbl(OperationTable.Rows(rowIndex)("CurrencyRate"))

                    inSum += inQtty * RecalculatePrice(inPrice, currentRate, discountInRow)

                End If
            Next

        End If

        Return inSum
    End Function

    ''' <summary>
    ''' Возвращает количество товара во всем документе до указанной строки.
    ''' </summary>
    ''' <param name="index">Индекс текущей строки</param>
    ''' <param name="goodID">Код товара</param>
    ''' <returns>Количество товара до текущей строки</returns>
    Private Function GoodQttyInOperation(ByVal index As Integer, ByVal goodID As Integer) As Double

        Dim inQtty As Double = 0


        ' Uses the same row range and GoodID filter as GoodSumInOperation and sums raw Quantity
        ' without Ratio; earlier rows of the good with Quantity 2 and 3 give 5.
        If index > 0 Then

            For rowindex As Integer = 0 To index - 1

                If CInt(OperationTable.Rows(rowindex)("GoodID")) = goodID Then

                    inQtty += CDbl(OperationTable.Rows(rowindex)("Quantity"))

                End If
            Next
        End If

        Return inQtty
    End Function

#End Region

End Class

End Namespace
