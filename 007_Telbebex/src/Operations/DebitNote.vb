' Models a note that takes goods out of stock at the sale price. It sets the operation kind, sign
' and option flags at construction and supplies the expression strings the base class asks for to
' compute row sums and VAT and to flag low prices. It also picks help keys and captions by state.
' FillQuantity turns each row into one or two StoreRow entries passed to FillUpdateTable: stock
' goes back to the original object or good, then the new quantity is deducted. The by-sum flag
' zeroes the sign, changes the texts and makes FillQuantity emit no stock rows.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data.Classes
Imports Telbebex.Resources

Namespace Operations

    ''' <summary>
    ''' Класс, для работы с накладные на расходы.
    ''' </summary>
    ''' <remarks>Унаследует все свойства и методы базового класса</remarks>
    Public Class DebitNote : Inherits operations

        ''' <summary>
        ''' True for the by-sum variant. It is written only through BySum and read by FillQuantity,
        ''' GetHelpKeyword and GetCaptionText to skip stock changes and choose texts.
        ''' </summary>
        Private m_isBySum As Boolean

#Region "Constructors"

        ''' <summary>
        ''' Конструктор класса
        ''' </summary>
        ''' <param name="dbApp">Соединения с базой данных на сервере</param>
        ''' <param name="dbRepl">Соединения с базой данных на клиенте</param>
        ''' <param name="currentConfig">Основные глобальные величины программы</param>
        ''' <param name="isBySum">Если true то работаем с накладными по сумме, иначе с обычными </param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database,
              ByVal currentConfig As Setup.Configuration, ByVal isBySum As Boolean)
            MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.None)

            OperType = TOperType.DebitNote
            ' Sign -1 marks the operation as reducing stock. It must be set before BySum, because
            ' the by-sum setter replaces it with 0 and assigning it afterwards would undo that.
            m_operSign = -1
            BySum = isBySum

            operOptions.HasPayment = True
            ' Lots are split only when lot tracking is on; LotName is also listed read-only in
            ' GetReadOnlyColumns in that case.
            operOptions.SplitLots = IsLotsActive
            operOptions.ReadOnlyLots = True

            ' These column names make the sale price PriceOut and VatOut the price and VAT
            ' sources, the same columns the expressions below are built from.
            calculationPrice = "PriceOut"
            calculationVAT = "VatOut"

        End Sub

#End Region

        ''' <summary>
        ''' Setting True zeroes m_operSign. Setting False does not restore -1, so the sign stays
        ''' whatever it was before.
        ''' </summary>
        Public WriteOnly Property BySum() As Boolean
            Set(ByVal value As Boolean)
                m_isBySum = value
                If m_isBySum Then
                    m_operSign = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Row sum converted by CurrencyRate. With Quantity 2, CurrencyRate 1, PriceOut 100 and
        ''' Discount 10 it gives 180 in fiscal-device mode and in the exclude-VAT mode. It gives
        ''' about 181.82 in the include-VAT mode (100 - 100*10/110 = 90.91 per unit) and 200
        ''' otherwise.
        ''' </summary>
        Protected Overrides Function GetExpressionRowSum() As String

            Dim str As String
            Select Case CalcMode
                Case CalculationMode.FiscalDevices
                    str = "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
                Case Else
                    ' Outside fiscal-device mode the discount method decides whether Discount is
                    ' taken as Discount/100 of the price or as Discount/(100+Discount) of it.
                    Select Case DiscountMode
                        Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            str = "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"
                        Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            str = "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                        Case Else
                            str = "Quantity * CurrencyRate * PriceOut"
                    End Select
            End Select
            Return str
        End Function

        ''' <summary>
        ''' Returns a Boolean expression that is true when PriceIn exceeds the sale price after the
        ''' same discount rule the sums use. PriceIn 95 with PriceOut 100 and Discount 10 is flagged
        ''' under either discount method (95 &gt; 90 or 95 &gt; 90.91), but not otherwise (95 &gt;
        ''' 100 is false).
        ''' </summary>
        Protected Overrides Function GetExpressionPaintPrice() As String
            Select Case DiscountMode
                Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                    Return "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"
                Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                    Return "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
                Case Else
                    Return "PriceIn > PriceOut"
            End Select
        End Function

        ''' <summary>
        ''' Same formulas as GetExpressionRowSum, but CurrencyRate is left out outside fiscal-device
        ''' mode, so the displayed sum is not converted. The fiscal-device branch still multiplies
        ''' by CurrencyRate.
        ''' </summary>
        Protected Overrides Function GetExpressionDisplaySum() As String
            Dim str As String
            Dim col As String = "PriceOut"
            Select Case CalcMode
                Case CalculationMode.FiscalDevices
                    str = "Quantity * CurrencyRate * PriceOut * (1 - (Discount / 100))"
                Case Else
                    Select Case DiscountMode
                        Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
                            str = String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", col)
                        Case Setup.Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
                            str = String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", col)
                        Case Else
                            str = String.Format("Quantity * {0}", col)
                    End Select
            End Select
            Return str
        End Function

        Protected Overrides Function GetExpressionVATSum() As String
            ' EnVATType.VATOut.ToString() yields the enum member name, so the expression reads
            ' Quantity * CurrencyRate * VATOut and needs a column of that name in the table.
            Return "Quantity * CurrencyRate * " & EnVATType.VATOut.ToString()
        End Function

        ''' <summary>
        ''' Формируем выражение для рассчета суммы НДС для отображения
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExpressionDisplayVAT() As String
            ' This display variant omits CurrencyRate, mirroring the difference between
            ' GetExpressionDisplaySum and GetExpressionRowSum.
            Return "Quantity * " & EnVATType.VATOut.ToString()
        End Function

#Region "Анализ и подготовка к работе"

        Public Overrides Function GetSpecificColumns() As String()
            ' Sale price and discount are the columns particular to this operation kind.
            Return New String() {"PriceOut", "Discount"}
        End Function

        ''' <summary>
        ''' Получение файла настройки форм
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Overrides Function GetSerializationFileName() As String
            Return "DebitNoteForm"
        End Function

        ''' <summary>
        ''' Зарегистрированное имя Help
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetHelpKeyword() As String
            ' Edit state always gets the edit help key, even for by-sum notes; New, Copy and every
            ' other state choose the by-sum or plain key from m_isBySum.
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy
                    If m_isBySum Then
                        Return Dictionary.GetResource("strHelpDebitNotesBySum")
                    End If
                    Return Dictionary.GetResource("strHelpDebitNotes")
                Case TOperationState.Edit
                    Return Dictionary.GetResource("strHelpEditDebitNotes")
                Case Else
                    If m_isBySum Then
                        Return Dictionary.GetResource("strHelpDebitNotesBySum")
                    End If
                    Return Dictionary.GetResource("strHelpDebitNotes")
            End Select
        End Function

        Public Overrides Function GetFormText() As String
            Return Dictionary.GetResource("strNotes")
        End Function

        ''' <summary>
        ''' Заголовок формы
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetCaptionText() As String
            Dim caption As String
            Select Case OperState
                Case TOperationState.New, TOperationState.Copy

                    caption = Dictionary.GetResource("strDebitNote")
                    If m_isBySum Then
                        ' Word order of the by-sum label depends on UI culture. For tr-TR it goes
                        ' before the note name with a space; for any other culture it is appended
                        ' directly with no separator.
                        If Threading.Thread.CurrentThread.CurrentUICulture.Name = "tr-TR" Then
                            caption = Dictionary.GetResource("strNotesBySum") & " " & caption
                        Else
                            caption = caption & Dictionary.GetResource("strNotesBySum")
                        End If
                    End If

                Case TOperationState.Edit
                    ' The edit caption shows the document number padded to ten digits and the date
                    ' in short format; number 42, for example, becomes 0000000042.
                    caption = Dictionary.GetResource("strEditDebitNoteCaption") & " " & Dictionary.GetResource("strNo") _
               & Format(m_docNumber, "0000000000") & " / " & m_docDate.ToString("d", SystemDTFI)
                Case Else
                    caption = Dictionary.GetResource("strDebitNote")
            End Select
            Return caption
        End Function

#End Region

#Region "Изменение количества"

        ''' <summary>
        ''' Заполнение таблицы для передачи в триггер на обновление остатков
        ''' </summary>
        ''' <param name="rowIndex"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillQuantity(ByVal rowIndex As Integer)

            ' By-sum notes move no stock. The update table is emptied and nothing is added, so no
            ' store rows reach the trigger.
            If m_isBySum Then
                UpdateTable.Rows.Clear()
                Return
            End If

            Dim newStoreQtty As Double = 0
            Dim quantity As Double
            Dim storeQtty As Double
            Dim goodID As Integer
            Dim goodName As String
            Dim ratio As Double
            Dim oldGoodId As Integer
            Dim oldGoodName As String
            Dim oldQuantity As Double

            Dim updateRow As New StoreRow

            goodID = OperationTable.Rows(rowIndex)("GoodID")
            goodName = OperationTable.Rows(rowIndex)("Name")
            ratio = OperationTable.Rows(rowIndex)("Ratio")
            oldQuantity = 0.0
            ' Quantity is converted to base units through Ratio, so 3 packs with Ratio 12 give 36;
            ' every stock delta below is in these units.
            quantity = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * ratio
            storeQtty = OperationTable.Rows(rowIndex)("StoreQuantity")

            ' Without lots, stock is matched only by object and good. The lot branch below also
            ' carries lot name, lot ID and unit purchase price.
            If Not IsLotsActive Then

                Select Case OperationTable.Rows(rowIndex).RowState
                    Case DataRowState.Added
                        ' A new row deducts its whole quantity, so the final StoreRow gets -36 for
                        ' the example above.
                        newStoreQtty = quantity

                    Case DataRowState.Modified
                        oldGoodId = OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original)
                        oldGoodName = OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original)
                        oldQuantity = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                        ' Outside Edit state a modified row leaves newStoreQtty at 0, so the final
                        ' StoreRow carries a zero change.
                        If m_operState = TOperationState.Edit Then

                            ' If the object or good changed, the old quantity is first returned as
                            ' a positive amount to the original object and old good, then the full
                            ' new quantity is deducted from the current one. Otherwise only the
                            ' difference is deducted: old 5 and new 8 base units give -3.
                            If originalObjectID <> ObjectID OrElse goodID <> oldGoodId Then

                                updateRow.rowIndex = rowIndex
                                updateRow.objectID = originalObjectID
                                updateRow.goodID = oldGoodId
                                updateRow.goodName = oldGoodName
                                updateRow.qttyToUpdate = oldQuantity
                                updateRow.storeQtty = storeQtty
                                ' The original GoodType is used so the returned stock is typed as
                                ' the old good.
                                updateRow.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original),
                                 GoodType)
                                FillUpdateTable(updateRow)
                                newStoreQtty = quantity
                            Else
                                newStoreQtty = quantity - oldQuantity
                            End If

                        End If
                    Case DataRowState.Unchanged
                        If m_operState = TOperationState.Edit Then
                            ' An unchanged row still moves stock when the document's object
                            ' changed. Its quantity goes back to the original object and is
                            ' deducted again from the new one.
                            If originalObjectID <> ObjectID Then
                                updateRow.rowIndex = rowIndex
                                updateRow.objectID = originalObjectID
                                updateRow.goodID = goodID
                                updateRow.goodName = goodName
                                updateRow.qttyToUpdate = quantity
                                updateRow.storeQtty = storeQtty
                                updateRow.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"),
                                 GoodType)
                                FillUpdateTable(updateRow)
                                newStoreQtty = quantity
                            End If

                        End If
                End Select

                ' This StoreRow is sent for every row state, with the sign flipped so a positive
                ' newStoreQtty becomes a deduction. For an unchanged row in the same object it
                ' carries 0.
                updateRow.rowIndex = rowIndex
                updateRow.objectID = ObjectID
                updateRow.goodID = goodID
                updateRow.goodName = goodName
                updateRow.qttyToUpdate = -newStoreQtty
                updateRow.storeQtty = storeQtty
                updateRow.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"), GoodType)
                FillUpdateTable(updateRow)
            Else
                Dim priceIn As Double
                ' Gives the purchase price per base unit: PriceIn 120 with Ratio 12 gives 10. A
                ' zero Ratio keeps PriceIn as is rather than dividing.
                If CType(OperationTable.Rows(rowIndex)("Ratio"), Double) <> 0 Then
                    priceIn = CDbl(OperationTable.Rows(rowIndex)("PriceIn")) / CType(OperationTable.Rows(rowIndex)("Ratio"), Double)
                Else
                    priceIn = OperationTable.Rows(rowIndex)("PriceIn")
                End If
                Dim lotName As String = OperationTable.Rows(rowIndex)("LotName")
                Dim lotID As Integer = OperationTable.Rows(rowIndex)("LotID")
                Dim oldLotName As String
                ' Starts equal to the current price so it has a value in the states that never
                ' read the original version.
                Dim oldPriceIn As Double = priceIn
                Dim oldLotID As Integer

                Select Case OperationTable.Rows(rowIndex).RowState
                    Case DataRowState.Added
                        newStoreQtty = quantity

                    Case DataRowState.Modified
                        oldGoodId = OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original)
                        oldGoodName = OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original)
                        oldQuantity = CDbl(OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original)) * CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                        oldLotName = OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original)
                        ' The original price is divided by the original Ratio the same way, so old
                        ' and new prices are compared per base unit.
                        oldPriceIn = OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original)
                        If CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original)) <> 0 Then
                            oldPriceIn = oldPriceIn / CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
                        End If
                        oldLotID = OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original)
                        If m_operState = TOperationState.Edit Then
                            ' In lot mode a change of lot name, lot ID or unit price also counts
                            ' as a move. The old quantity returns to the old lot and the new
                            ' quantity is deducted in full.
                            If originalObjectID <> ObjectID OrElse goodID <> oldGoodId OrElse oldLotName <> lotName OrElse oldPriceIn <> priceIn OrElse
               oldLotID <> lotID Then

                                updateRow.rowIndex = rowIndex
                                updateRow.objectID = originalObjectID
                                updateRow.goodID = oldGoodId
                                updateRow.goodName = oldGoodName
                                updateRow.qttyToUpdate = oldQuantity
                                updateRow.lotName = oldLotName
                                updateRow.lotPrice = oldPriceIn
                                updateRow.lotID = oldLotID
                                updateRow.storeQtty = storeQtty
                                updateRow.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original),
                                 GoodType)
                                FillUpdateTable(updateRow)
                                newStoreQtty = quantity
                            Else
                                newStoreQtty = quantity - oldQuantity
                            End If
                        End If
                    Case DataRowState.Unchanged
                        If m_operState = TOperationState.Edit Then
                            If originalObjectID <> ObjectID Then

                                updateRow.rowIndex = rowIndex
                                updateRow.objectID = originalObjectID
                                updateRow.goodID = goodID
                                updateRow.goodName = goodName
                                updateRow.qttyToUpdate = quantity
                                updateRow.lotName = lotName
                                updateRow.lotPrice = priceIn
                                updateRow.lotID = lotID
                                updateRow.storeQtty = storeQtty
                                updateRow.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"),
                                GoodType)
                                FillUpdateTable(updateRow)
                                newStoreQtty = quantity

                            End If
                        End If
                End Select

                ' Final StoreRow for the current lot, built like the non-lot branch but also
                ' carrying lot name, ID and unit price.
                updateRow.rowIndex = rowIndex
                updateRow.objectID = ObjectID
                updateRow.goodID = goodID
                updateRow.goodName = goodName
                updateRow.qttyToUpdate = -newStoreQtty
                updateRow.lotName = lotName
                updateRow.lotPrice = priceIn
                updateRow.lotID = lotID
                updateRow.storeQtty = storeQtty
                updateRow.GoodType = CType(OperationTable.Rows(rowIndex)("GoodType"), GoodType)
                FillUpdateTable(updateRow)
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Перечисление колонок, которые должны быть заблокированы для записи (GetReadOnlyColumns)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetReadOnlyColumns() As String()
            ' Code, barcodes, catalog, row number, computed sum and stock quantity are never
            ' editable in this operation.
            Dim lst As New List(Of String)
            lst.AddRange({"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "StoreQuantity"})

            If IsLotsActive Then
                lst.Add("LotName")
            End If
            ' PriceOut stays editable only when the configuration allows changing the sale price.
            If Not m_config.AllowChangeSalePrice Then
                lst.Add("PriceOut")
            End If
            Return lst.ToArray()
        End Function
    End Class
End Namespace
