' Two checks on a saved operation, selected by its Acct and OperType, run COUNT queries against
' the replication database and return True when the count is above zero. The first looks for
' matching payments whose payment type carries a given payment method. The second looks for
' matching fiscal receipts of two receipt types.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Data.Database
Imports Telbebex.ElectronicCashRegisters
Imports Telbebex.ExportImport
Imports Telbebex.ExportImport.ImportPreview
Imports Telbebex.GoodsNomenclatures
Imports Telbebex.Operations.DBLayer
Imports Telbebex.Reports
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.WarehousePro

Namespace Operations

Partial Public Class TaxDocumentForm
    Inherits MIForm

#Region "Fiscal Receipts"

    ''' <summary>
    ''' Checks if the documnet is paid with the Bank method.
    ''' </summary>
    Private Function OperationWasPaidByBank(ByVal Acct As Integer, ByVal Opertype As Integer) As Boolean
        ' Counts payments with Mode 1 whose joined payment type has PaymentMethod 2. Because the
        ' WHERE clause filters on pt.PaymentMethod, payments without a matching paymenttypes row
        ' drop out even though the join is LEFT.
        Return CInt(m_Document.DatabaseReplication.ExecuteScalar("SELECT COUNT(paym.ID) FROM payments paym " _
                                               & "LEFT JOIN paymenttypes pt ON pt.ID = paym.Type " _
                                               & "WHERE paym.OperType = ? AND paym.Acct = ? AND paym.Mode = ? AND pt.PaymentMethod = ?",
                                               Opertype, Acct, 1, 2)) > 0
    End Function

    ''' <summary>
    ''' Checks if the documnet has a fiscal receipt.
    ''' </summary>
    Private Function OperationHasFiscalReceipt(ByVal Acct As Integer, ByVal Opertype As Integer) As Boolean
        ' Only receipts with ReceiptType 1 or 3 are counted, so other receipt types, or no rows at
        ' all, give False.
        Return CInt(m_Document.DatabaseReplication.ExecuteScalar("SELECT COUNT(ID) FROM ecrreceipts WHERE OperType = ? AND Acct = ? AND ReceiptType IN (?, ?)",
                                               Opertype, Acct, 1, 3)) > 0
    End Function

#End Region

End Class

End Namespace
