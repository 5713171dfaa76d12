' Records a stock write-off: each row takes stock out of the store (sign -1), valued at the
' purchase price PriceIn with input VAT, and carries no payment, no discount and no price rules.
' The base operation calls FillQuantity for each row, and FillQuantity turns that row into one or
' more StoreRow entries passed to FillUpdateTable. When a saved document is edited, the original
' quantity is first returned to the original object, good or lot, and then the new quantity is
' taken out. Save runs automatic production before the base save. The expression builders give the
' row, display, VAT and highlight formulas for the grid.
Imports Telbebex.DataBase
Imports Telbebex.CommonModule
Imports Telbebex.CommonLibrary
Imports Telbebex.Security.UserSecurity
Imports Telbebex.ModuleCollection
Imports Telbebex.BaseProgram
Imports Telbebex.UserMessages
Imports Telbebex.Common
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Documents
Imports Telbebex.GoodsLibrary
Imports Telbebex.Setup

Namespace Operations

#Region " class WriteOff "
  Public Class WriteOff
    Inherits operations

#Region " member variables "


#End Region

#Region " member functions "

#Region " - constructor - "

    Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal dbRepl As Telbebex.Data.Database, ByVal currentConfig As Telbebex.Setup.Configuration)
      ' PriceIn is passed to the base as the price basis, so the whole document is valued at
      ' purchase price rather than sale price.
      MyBase.New(dbApp, dbRepl, currentConfig, DiscountedPrice.PriceIn)

      m_operType = TOperType.WriteOut
      calculationPrice = "PriceIn"      ' Цената 
      calculationVAT = "VatIn"          ' ДДС
      m_operSign = -1     'тази константа само указва ,че тази операция намалява количество и сума в склада ..това полето се използва от STORES.Currentqtty

      ' WriteoffOptions
      Me.operOptions.HasPayment = False
      ' Lots are split per row only when lot accounting is on, and lot names stay read-only, which
      ' matches GetReadOnlyColumns adding LotName in that case.
      Me.operOptions.SplitLots = IsLotsActive
      Me.operOptions.ReadOnlyLots = True
      Me.operOptions.PaintQtty = True
      ' With discounts and price rules off, GetExpressionRowSum uses the same discount-free
      ' formula in every discount mode.
      Me.operOptions.DoNotApplyDiscount = True
      Me.operOptions.ApplyPriceRules = False
      Me.operOptions.PurchasePriceMatters = True
    End Sub
#End Region

#Region " - configuration - "
    '-----------------
    'зареди настройките на обекта
    '-----------------
    Protected Overrides Sub LoadConfiguration()
      MyBase.LoadConfiguration()
    End Sub
#End Region

#Region " - FILLING - "
    ''' <summary>
    ''' Попълва таблицата за обновяване на наличностите
    ''' </summary>
    ''' <param name="rowIndex">реда от който взимаме данните</param>
    ''' <remarks></remarks>
    Protected Overrides Sub FillQuantity(rowIndex As Integer)
      ' Builds the stock-update entries for one grid row. actualQtty is Quantity multiplied by
      ' Ratio, so 3 packs with a ratio of 12 move 36 base units. The closing entry always negates
      ' qttyToUpdate, because a write-off lowers stock.
      Dim qttyToUpdate As Double    'количеството което трябва да бъде обновено
      Dim storeQtty As Double       'количеството което влиза в склада или се изважда...с този знак се обновяват наличностите
      Dim goodName As String
      Dim goodID, goodOldID As Integer
      Dim goodOldName As String
      Dim ratio As Double           'коефициет 
      Dim qttyOldToUpdate As Double 'старото количество което ще се обнови при ЪМП от 1 на 2 за изтритите редове в СУБД
      Dim updateRow As StoreRow     'структура от данни която съдържа данни за обновяване количествата при ЪМП от 2 стъпка  
      updateRow = New StoreRow
      Dim actualQtty As Double      ' Quntity * Ratio
      Dim lotName As String
      Dim lotOldName As String
      Dim lotID, lotOldID As Integer
      Dim lotPrice As Double
      Dim lotOldPrice As Double
      Dim rowState As DataRowState

      goodID = OperationTable.Rows(rowIndex)("GoodID")
      goodName = OperationTable.Rows(rowIndex)("Name")
      ratio = OperationTable.Rows(rowIndex)("Ratio")
      ' qttyOldToUpdate and qttyToUpdate start at 0. A Modified row outside Edit state, or an
      ' Unchanged row whose object did not change, therefore ends with a closing entry of zero.
      qttyOldToUpdate = 0
      actualQtty = CDbl(OperationTable.Rows(rowIndex)("Quantity")) * ratio
      storeQtty = OperationTable.Rows(rowIndex)("StoreQuantity")

      If Not IsLotsActive Then
        '------------------------
        ' НЕ ИЗПОЛЗВАМЕ ПАРТИДЕН УЧЕТ
        '------------------------
        Select Case OperationTable.Rows(rowIndex).RowState

          Case DataRowState.Added
            qttyToUpdate = actualQtty

          ' In Edit state, an edit that keeps the same object and good is settled as a difference.
          ' For example, an original 5 × 2 = 10 changed to 7 × 2 = 14 gives qttyToUpdate 4 and a
          ' closing entry of -4.
          Case DataRowState.Modified
            goodOldID = OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original)
            goodOldName = OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original)
            qttyOldToUpdate = OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original) * OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original)
            '---------------------
            'Пълен устаарел ред
            '---------------------
            If m_operState = TOperationState.Edit Then

              ' If the object or the good changed, a difference would go to the wrong stock line.
              ' The original quantity is therefore queued back, positive, against the original
              ' object and good, and the full new quantity is taken out below.
              If originalObjectID <> Me.ObjectID OrElse goodID <> goodOldID Then
                updateRow.rowIndex = rowIndex
                updateRow.objectID = originalObjectID
                updateRow.goodID = goodOldID
                updateRow.goodName = goodOldName
                updateRow.qttyToUpdate = qttyOldToUpdate
                updateRow.storeQtty = storeQtty ' използва се при ЪМП
                updateRow.GoodType = OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original)
                FillUpdateTable(updateRow)
                qttyToUpdate = actualQtty
              Else
                ' при ЪМП през стъпка2 (подмяна ) или при еднаква операция
                qttyToUpdate = actualQtty - qttyOldToUpdate
              End If

            End If

          ' An unchanged row in a document moved to a different object is returned in full to
          ' originalObjectID. The same full quantity is then removed from the current object.
          Case DataRowState.Unchanged
            ''''''''''''''
            ' ЪМП изтрит ред 1 ред от операцията 
            ' пренесен е в нова операция
            If m_operState = TOperationState.Edit AndAlso originalObjectID <> Me.ObjectID Then
              updateRow.rowIndex = rowIndex
              updateRow.objectID = originalObjectID
              updateRow.goodID = goodID
              updateRow.goodName = goodName
              updateRow.qttyToUpdate = actualQtty
              updateRow.storeQtty = storeQtty  'използва се при ЪМП
              updateRow.GoodType = OperationTable.Rows(rowIndex)("GoodType")
              FillUpdateTable(updateRow)
              qttyToUpdate = actualQtty
            End If

        End Select

        ' Closing entry for the current object and good. storeQtty comes from the row's
        ' StoreQuantity column and is the same in both entries.
        updateRow.rowIndex = rowIndex
        updateRow.objectID = Me.ObjectID
        updateRow.goodID = goodID
        updateRow.goodName = goodName
        updateRow.qttyToUpdate = -qttyToUpdate

        updateRow.storeQtty = storeQtty ' използва се при ЪМП от 2ра стъпка за да се пооправят наличностите
        updateRow.GoodType = OperationTable.Rows(rowIndex)("GoodType")
        FillUpdateTable(updateRow)

      Else
        '------------------------
        ' ИЗПОЛЗВАМЕ ПАРТИДЕН УЧЕТ
        '------------------------

        ' изчисляваме реалната цена по която е изписана партидата
        If CDbl(OperationTable.Rows(rowIndex)("Ratio")) <> 0 Then
          ' Lots are matched by the price per base unit, so PriceIn is divided by Ratio. For
          ' example, 12 / 3 gives 4. A zero ratio keeps PriceIn as it is, which avoids division by
          ' zero.
          lotPrice = CDbl(OperationTable.Rows(rowIndex)("PriceIn")) / CDbl(OperationTable.Rows(rowIndex)("Ratio"))
        Else
          lotPrice = OperationTable.Rows(rowIndex)("PriceIn")
        End If
        lotName = OperationTable.Rows(rowIndex)("LotName")
        lotID = OperationTable.Rows(rowIndex)("LotID")
        ' lotOldPrice defaults to the current lot price. Only a Modified row overwrites it with
        ' the original per-unit price.
        lotOldPrice = lotPrice

        rowState = OperationTable.Rows(rowIndex).RowState

        Select Case rowState

          Case DataRowState.Added
            qttyToUpdate = actualQtty

          Case DataRowState.Modified
            goodOldID = OperationTable.Rows(rowIndex)("GoodID", DataRowVersion.Original)
            goodOldName = OperationTable.Rows(rowIndex)("Name", DataRowVersion.Original)
            qttyOldToUpdate = OperationTable.Rows(rowIndex)("Quantity", DataRowVersion.Original) * OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original)
            lotOldName = OperationTable.Rows(rowIndex)("LotName", DataRowVersion.Original)
            lotOldPrice = OperationTable.Rows(rowIndex)("PriceIn", DataRowVersion.Original)
            ' The original price is normalised by the original ratio, in the same way as lotPrice,
            ' so the two can be compared per base unit.
            If CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original)) <> 0 Then
              lotOldPrice = lotOldPrice / CDbl(OperationTable.Rows(rowIndex)("Ratio", DataRowVersion.Original))
            End If
            lotOldID = OperationTable.Rows(rowIndex)("LotID", DataRowVersion.Original)

            '---------------------
            'Пълен устаарел ред
            '---------------------
            If m_operState = TOperationState.Edit Then

              ' With lots, changing the object, good, lot name, lot price or lot ID counts as a
              ' different stock line. The old quantity is returned to the old lot in full, and the
              ' new quantity is taken out below. Only an edit that changes the quantity alone is
              ' settled as a difference.
              If originalObjectID <> Me.ObjectID OrElse goodID <> goodOldID OrElse
                 lotOldName <> lotName OrElse lotOldPrice <> lotPrice OrElse lotOldID <> lotID Then

                ' запомняме изтрия ред
                updateRow.rowIndex = rowIndex
                updateRow.objectID = originalObjectID
                updateRow.goodID = goodOldID
                updateRow.goodName = goodOldName
                updateRow.qttyToUpdate = qttyOldToUpdate
                updateRow.lotName = lotOldName
                updateRow.lotPrice = lotOldPrice
                updateRow.lotID = lotOldID
                updateRow.storeQtty = storeQtty ' използва се при ЪМП

                updateRow.GoodType = OperationTable.Rows(rowIndex)("GoodType", DataRowVersion.Original)
                FillUpdateTable(updateRow)

                qttyToUpdate = actualQtty 'цялото количество съм го върнал
              Else
                ' при ЪМП през стъпка2 (подмяна ) или при еднаква операция
                qttyToUpdate = actualQtty - qttyOldToUpdate
              End If

            End If

          Case DataRowState.Unchanged
            ''''''''''''''
            ' ЪМП изтрит ред 1 ред от операцията 
            If m_operState = TOperationState.Edit AndAlso originalObjectID <> Me.ObjectID Then
              updateRow.rowIndex = rowIndex
              updateRow.objectID = originalObjectID
              updateRow.goodID = goodID
              updateRow.goodName = goodName
              updateRow.qttyToUpdate = actualQtty
              updateRow.lotName = lotName
              updateRow.lotPrice = lotPrice
              updateRow.lotID = lotID
              updateRow.storeQtty = storeQtty ' използва се при ЪМП

              updateRow.GoodType = OperationTable.Rows(rowIndex)("GoodType")
              FillUpdateTable(updateRow)
              qttyToUpdate = actualQtty 'цялото количество съм го върнал
            End If
        End Select

        ' The closing lot entry carries the current lot identity and price. Its quantity is
        ' negative, to take the stock out.
        updateRow.rowIndex = rowIndex
        updateRow.objectID = Me.ObjectID
        updateRow.goodID = goodID
        updateRow.goodName = goodName
        updateRow.qttyToUpdate = -qttyToUpdate
        updateRow.lotName = lotName
        updateRow.lotPrice = lotPrice
        updateRow.lotID = lotID
        updateRow.storeQtty = storeQtty ' използва се при ЪМП
        updateRow.GoodType = OperationTable.Rows(rowIndex)("GoodType")
        FillUpdateTable(updateRow)
      End If

    End Sub

#End Region

#Region " - transaction control - "
    Public Overrides Function Save(Optional isCommitTransaction As Boolean = True) As Boolean
      ' Automatic production runs first, with the same commit flag, and the base Save follows. Any
      ' stock it produces is in place before the write-off takes stock out.
      Call PerformAutomaticProduction(isCommitTransaction)
      Return MyBase.Save(isCommitTransaction)
    End Function
#End Region

#Region " - calculation - "
    'експрешън за сумата на реда
    Protected Overrides Function GetExpressionRowSum() As String
      Dim s As String

      ' All three discount modes return the same expression. The stored row sum is quantity ×
      ' currency rate × purchase price, with no discount.
      Select Case discountMode

        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
          s = "Quantity * CurrencyRate * PriceIn"

        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
          s = "Quantity * CurrencyRate * PriceIn"

        Case Else ' Configuration.TDiscountMethod.WithoutDiscount
          s = "Quantity * CurrencyRate * PriceIn"

      End Select

      Return s
    End Function

    'експрешъни за изчисляване на сумата за показване-без ДДС
    Protected Overrides Function GetExpressionDisplaySum() As String
      Dim s, price As String

      ' When purchase prices are hidden from the user, the displayed sum and VAT switch to
      ' PriceOut.
      If Me.IsPriceInHidden Then
        price = "PriceOut"
      Else
        price = "PriceIn"
      End If

      ' These are display-only formulas, without CurrencyRate. For a price of 10 and a Discount of
      ' 20, the first mode gives 10 - 2 = 8. The second treats the discount as part of a gross
      ' amount and gives 10 - 10 × 20 / 120 ≈ 8.33. Any other mode shows Quantity × price.
      Select Case discountMode
        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
          s = String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", price)

        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
          s = String.Format("Quantity * ({0} - ({0} * (Discount / (100 + Discount))))", price)

        Case Else ' Configuration.TDiscountMethod.WithoutDiscount
          s = String.Format("Quantity * {0}", price)

      End Select

      Return s
    End Function

    'експрешън за сумата за ддс -за показване и обновяване
    Protected Overrides Function GetExpressionVATSum() As String
      ' The enum member name is concatenated into the expression as a column name, and it is
      ' always the input-VAT column.
      Return "Quantity * CurrencyRate * " & EnVATType.VATIn.ToString
    End Function

    'експрешън за ддс -само за показване
    Protected Overrides Function GetExpressionDisplayVAT() As String
      Dim s As String
      If Me.IsPriceInHidden Then
        s = "Quantity * " & EnVATType.VATOut.ToString
      Else
        s = "Quantity * " & EnVATType.VATIn.ToString
      End If

      Return s
    End Function
#End Region

#Region " - function returns - "

    Public Overrides Function GetSpecificColumns() As String()
      ' A one-element array whose only specific column is PriceIn.
      Dim s(0) As String
      s(0) = "PriceIn"
      Return s
    End Function

    Friend Overrides Function GetSerializationFileName() As String
      Return "WriteOffForm"
    End Function

    Public Overrides Function GetHelpKeyword() As String

      Select Case OperState

        ' New and Copy states share the toolbar resource, and so does any other state. Only Edit
        ' gets its own help entry.
        Case TOperationState.New, TOperationState.Copy

          Return GetResource("strWriteOutToolbar")

        Case TOperationState.Edit

          Return GetResource("strHelpEditWriteOut")

        Case Else

          Return GetResource("strWriteOutToolbar")

      End Select
    End Function

    Public Overrides Function GetCaptionText() As String

      Select Case OperState

        Case TOperationState.New, TOperationState.Copy

          Return GetResource("strWriteOutToolbar")

        Case TOperationState.Edit

          ' The edit caption pads the document number to ten digits, so 42 becomes 0000000042. It
          ' then adds the document date in short-date form using SystemDTFI.
          Return GetResource("strEditWriteOutCaption") & " " & GetResource("strNo") & Format(m_docNumber, "0000000000") &
                 " / " & m_docDate.ToString("d", Telbebex.Common.CommonModule.SystemDTFI)

        Case Else

          Return GetResource("strWriteOutToolbar")

      End Select
    End Function

    Public Overrides Function GetReadOnlyColumns() As String()
      Dim tempReadOnlyCollection As New List(Of String)
      ' PriceIn and StoreQuantity are locked because the write-off takes them from stock data
      ' rather than from user input.
      tempReadOnlyCollection.AddRange(New String() {"Code", "Barcode1", "Catalog1", "RowNumber",
                                       "DisplaySum", "PriceIn", "StoreQuantity"})
      If IsLotsActive Then
        tempReadOnlyCollection.Add("LotName")
      End If
      Return tempReadOnlyCollection.ToArray
    End Function

    Public Overrides Function GetFormText() As String
      Return GetResource("strWriteOutToolbar")
    End Function

    Protected Overrides Function GetExpressionPaintPrice() As String
      Dim s As String
      ' The expression is true when the purchase price is above the sale price after discount. In
      ' the first mode, PriceIn 9 against PriceOut 10 with Discount 20 compares 9 with 8 and is
      ' true. The discount formulas match those in GetExpressionDisplaySum.
      Select Case discountMode
        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount
          s = "PriceIn > (PriceOut - (PriceOut * (Discount / 100)))"
        Case Configuration.TDiscountMethod.dmBasedOnDocumentPriceIncludeVatExcludeDiscount
          s = "PriceIn > (PriceOut - (PriceOut * (Discount / (100 + Discount))))"
        Case Else ' Configuration.TDiscountMethod.WithoutDiscount
          s = "PriceIn > PriceOut"
      End Select
      Return s
    End Function
#End Region

#End Region

  End Class
#End Region

End Namespace
