''' <summary>
''' Why a fiscal receipt is reversed; the numbers are the storno types of the fiscal devices.
''' </summary>
Public Enum TRefundReason
    Other = 0
    Refund = 1
    ReduceBase = 2
End Enum

''' <summary>
''' The fiscal receipt that a refund reverses, as entered in RefundParametersForm: the fiscal
''' memory of the device (FMID), the receipt number and date, the unique sale number and the
''' reason. The fiscal device back ends send them with the reversal receipt.
''' </summary>
Public Class RefundParameters
    Public Property FMID As String = String.Empty
    Public Property ReceiptID As String = String.Empty
    Public Property ReceiptDate As Date
    Public Property UniqueSaleNumber As String = String.Empty
    Public Property Reason As TRefundReason = TRefundReason.Refund
End Class
