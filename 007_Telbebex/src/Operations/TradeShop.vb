' Configures a Sale-derived operation for shop (point-of-sale) trading and supplies its
' shop-specific behaviour. The constructor passes the shop operation type to the base class, then
' sets shop defaults: payment, read-only lots, POS mode, and lot splitting whenever lots are
' active. The other overrides provide the form's serialization name, caption, help text, icon and
' locked grid columns. The reset routine empties every working table and leaves one blank row with
' recalculated totals.
Imports System.Globalization
Imports System.Data.OleDb
Imports Telbebex.Common
Imports Telbebex.Nomenclatures
Imports Telbebex.DBUtils
Imports Telbebex.Data
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Operations

Public Class TradeShop
    Inherits Sale

    Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration)
        MyBase.New(dbApp, dbRepl, currentConfig, CommonModule.TOperType.TradeShop)

        m_operType = CommonModule.TOperType.TradeShop
        m_operSign = -1

        ' опции магазины по умолчанию
        operOptions.HasPayment = True
        ' Lot splitting is switched on only when lots are active.
        operOptions.SplitLots = IsLotsActive
        operOptions.ReadOnlyLots = True
        operOptions.POSMode = True
    End Sub

    Friend Overrides Function GetSerializationFileName() As String
        Return "TradeShopForm"
    End Function

    Public Overrides Function GetHelpKeyword() As String
        ' Every branch returns the same resource, so the result never depends on OperState. The
        ' same holds for GetCaptionText.
        Select Case OperState
            Case CommonModule.TOperationState.View
                Return Dictionary.GetResource("strTradeObjectTooltip")
            Case CommonModule.TOperationState.New
                Return Dictionary.GetResource("strTradeObjectTooltip")
            Case Else
                Return Dictionary.GetResource("strTradeObjectTooltip")
        End Select
    End Function
    Public Overrides Function GetCaptionText() As String
        Select Case OperState
            Case CommonModule.TOperationState.View
                Return Dictionary.GetResource("strTradeObjectTooltip")
            Case CommonModule.TOperationState.New
                Return Dictionary.GetResource("strTradeObjectTooltip")
            Case Else
                Return Dictionary.GetResource("strTradeObjectTooltip")
        End Select
    End Function

    ''' <summary>
    ''' Возвращает иконку, ассоциированную с операцией
    ''' </summary>
    ''' <returns>иконка</returns>
    Public Overrides Function GetOperationIcon() As Drawing.Icon
        Return RM.GetObject("IconTradeShop", CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetReadOnlyColumns() As String()
        Dim readOnlyColumns As New List(Of String)
        readOnlyColumns.AddRange({"Code", "Barcode1", "Catalog1", "RowNumber", "DisplaySum", "StoreQuantity", "PriceOut", "Currency"})

        ' Command() gives the raw command-line string. Lower-casing it makes the switch
        ' case-insensitive, so "NoTradeShopDiscount" anywhere in the arguments locks the Discount
        ' column.
        If Command().ToLower.Contains("notradeshopdiscount") Then
            readOnlyColumns.Add("Discount")
        End If

        If IsLotsActive Then
            readOnlyColumns.Add("LotName")
        End If

        Return readOnlyColumns.ToArray
    End Function

    Public Overrides Sub ClearOperation()
        m_docNumber = 0
        OperationTable.Clear()
        UpdateTable.Clear()
        ' The cash receipt may not exist yet, so it is cleared only when present.
        If m_cashReceipt IsNot Nothing Then m_cashReceipt.Clear()

        If IsLotsActive Then m_lotsTable.Clear()
        ' The counter is reset before AddEmptyRow so the blank row is numbered from the restarted
        ' sequence. CalculateTotal then runs on that single empty row.
        ResetAutoIncrementColumn()
        AddEmptyRow()
        CalculateTotal()

        ' Очищаем шапку операции
        docSourceOperType = CommonModule.TOperType.TradeShop
    End Sub

End Class

End Namespace
