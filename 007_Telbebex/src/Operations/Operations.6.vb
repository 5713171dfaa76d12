' Turns one row of operation data into an OperationData object, and removes rows from
' OperationTable by position. GetOperationRow reads each column by name and replaces nulls with
' fixed defaults. Most text fields are passed through Truncate with a limit of 255. When
' IsLotsActive is true, it also reads lot details from the row's first "GoodLots" child row.
' DeleteOperationRow calls CalculateTotal after a removal unless suspendFlag is set.
Imports Telbebex.Common

Namespace Operations
Partial Public MustInherit Class operations
    Implements IDisposable

#Region "Properties"
#End Region

#Region "Public and protected methods"
    ''' <summary>
    ''' Every column named below must exist in rowToGet's table, because reading a missing column
    ''' throws. Null numeric fields default to 0, except Quantity, Ratio, CurrencyID, CurrencyRate,
    ''' GoodType and ItemRatio, which default to 1.
    ''' </summary>
    Public Overridable Function GetOperationRow(ByVal rowToGet As DataRow) As OperationData
        Dim OperationRow As New OperationData

        OperationRow.GoodID = IIf(IsDBNull(rowToGet.Item("GoodID")), 0, rowToGet.Item("GoodID"))
        OperationRow.Code = Truncate(IIf(IsDBNull(rowToGet.Item("Code")), String.Empty, rowToGet.Item("Code")), 255)
        OperationRow.Barcode1 = Truncate(IIf(IsDBNull(rowToGet.Item("Barcode1")), String.Empty, rowToGet.Item("Barcode1")), 255)
        OperationRow.Catalog1 = Truncate(IIf(IsDBNull(rowToGet.Item("Catalog1")), String.Empty, rowToGet.Item("Catalog1")), 255)
        OperationRow.Name = Truncate(IIf(IsDBNull(rowToGet.Item("Name")), String.Empty, rowToGet.Item("Name")), 255)
        OperationRow.Measure = Truncate(IIf(IsDBNull(rowToGet.Item("Measure")), String.Empty, rowToGet.Item("Measure")), 255)
        ' A null Ratio becomes 1, and the next line turns a stored 0 into 1 as well. So a stored 0
        ' gives 1, while 2.5 stays 2.5.
        OperationRow.Ratio = IIf(IsDBNull(rowToGet.Item("Ratio")), 1, rowToGet.Item("Ratio"))
        OperationRow.Ratio = IIf(OperationRow.Ratio = 0, 1, OperationRow.Ratio)
        OperationRow.VATValue = IIf(IsDBNull(rowToGet.Item("VATValue")), 0, rowToGet.Item("VATValue"))
        ' VATPercent takes the same number as VATValue, so both hold it when the method returns.
        OperationRow.VATPercent = OperationRow.VATValue
        OperationRow.Quantity = IIf(IsDBNull(rowToGet.Item("Quantity")), 1, rowToGet.Item("Quantity"))
        OperationRow.StoreQuantity = IIf(IsDBNull(rowToGet.Item("StoreQuantity")), 0, rowToGet.Item("StoreQuantity"))
        OperationRow.PriceIn = IIf(IsDBNull(rowToGet.Item("PriceIn")), 0, rowToGet.Item("PriceIn"))
        OperationRow.PriceOut = IIf(IsDBNull(rowToGet.Item("PriceOut")), 0, rowToGet.Item("PriceOut"))
        OperationRow.Discount = IIf(IsDBNull(rowToGet.Item("Discount")), 0, rowToGet.Item("Discount"))
        OperationRow.CurrencyID = IIf(IsDBNull(rowToGet.Item("CurrencyID")), 1, rowToGet.Item("CurrencyID"))
        OperationRow.CurrencyRate = IIf(IsDBNull(rowToGet.Item("CurrencyRate")), 1, rowToGet.Item("CurrencyRate"))
        OperationRow.Currency = Truncate(IIf(IsDBNull(rowToGet.Item("Currency")), String.Empty, rowToGet.Item("Currency")), 255)

        OperationRow.IsRecipe = IIf(IsDBNull(rowToGet.Item("IsRecipe")), False, rowToGet.Item("IsRecipe"))
        OperationRow.IsFixedPrice = IIf(IsDBNull(rowToGet.Item("IsFixedPrice")), False, rowToGet.Item("IsFixedPrice"))
        OperationRow.FixedPrice = IIf(IsDBNull(rowToGet.Item("FixedPrice")), 0, rowToGet.Item("FixedPrice"))
        OperationRow.GoodType = IIf(IsDBNull(rowToGet.Item("GoodType")), 1, rowToGet.Item("GoodType"))
        OperationRow.ItemRatio = IIf(IsDBNull(rowToGet.Item("ItemRatio")), 1, rowToGet.Item("ItemRatio"))
        OperationRow.Note = Truncate(IIf(IsDBNull(rowToGet.Item("Note")), String.Empty, rowToGet.Item("Note")), 255)

        ' When the column is null, UserRealTime keeps whatever value OperationData gave it.
        If Not rowToGet.Item("UserRealTime") Is DBNull.Value Then
            OperationRow.UserRealTime = CDate(rowToGet.Item("UserRealTime"))
        End If

        ' Lot columns and the GoodLots relation are read only in this branch. Otherwise Lot,
        ' LotID, SerialNo, Location and the two dates keep the values OperationData gave them.
        If Me.IsLotsActive Then
            OperationRow.Lot = Truncate(IIf(IsDBNull(rowToGet.Item("LotName")), "NA", rowToGet.Item("LotName")), 255)
            OperationRow.LotID = IIf(IsDBNull(rowToGet.Item("LotID")), 1, rowToGet.Item("LotID"))

            ' Takes the first child row of the "GoodLots" relation. A row without a child makes
            ' the index (0) throw.
            Dim LotsChildRow As DataRow = rowToGet.GetChildRows("GoodLots")(0)
            OperationRow.SerialNo = Truncate(IIf(IsDBNull(LotsChildRow.Item("SerialNo")), String.Empty, LotsChildRow.Item("SerialNo")), 255)
            OperationRow.Location = IIf(IsDBNull(LotsChildRow.Item("Location")), String.Empty, LotsChildRow.Item("Location"))
            ' IsDate is False for a null as well as for a non-date value, so either case sets
            ' EndDate to Nothing. ProductionDate is handled the same way below.
            If IsDate(LotsChildRow.Item("EndDate")) Then
                OperationRow.EndDate = CDate(LotsChildRow.Item("EndDate"))
            Else
                OperationRow.EndDate = Nothing
            End If
            If IsDate(LotsChildRow.Item("ProductionDate")) Then
                OperationRow.ProductionDate = CDate(LotsChildRow.Item("ProductionDate"))
            Else
                OperationRow.ProductionDate = Nothing
            End If
        End If
        ' Read whether or not lots are active.
        OperationRow.LabeledItemData = IIf(IsDBNull(rowToGet.Item("LabeledItem")), Nothing, rowToGet.Item("LabeledItem"))
        Return OperationRow
    End Function


    ''' <summary>
    ''' rowIndex must lie between 0 and Rows.Count - 1, or RemoveAt throws. The total is
    ''' recalculated only while suspendFlag is False.
    ''' </summary>
    Public Sub DeleteOperationRow(ByVal rowIndex As Integer)
        Dim rowToDelete As DataRow = OperationTable.Rows(rowIndex)
        OperationTable.Rows.RemoveAt(rowIndex)
        If Not suspendFlag Then CalculateTotal()
    End Sub
#End Region

End Class
End Namespace
