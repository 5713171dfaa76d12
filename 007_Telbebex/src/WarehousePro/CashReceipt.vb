Imports Telbebex.Common.CommonModule

Namespace WarehousePro

    ''' <summary>
    ''' A cash receipt to be printed on a fiscal device: the lines of the document (filled by
    ''' operations.FillOperationRow when printing to the cash register is on), its total and how it
    ''' was paid, one amount per payment type.
    ''' </summary>
    Public Class CashReceipt
        Public Property Total As Double
        Public Property PaidCash As Double
        Public Property PaidCard As Double
        Public Property PaidBank As Double
        Public Property PaidVoucher As Double
        Public Property PaidAdvanced As Double
        Public Property PaidElectronicPoints As Double
        Public Property PaidOther1 As Double
        Public Property PaidOther2 As Double
        Public Property PaidOther3 As Double
        Public Property PaidOther4 As Double
        Public ReadOnly Property ReceiptLines As New List(Of ReceiptLine)

        ''' <summary>
        ''' Empties the receipt: no lines, no total and nothing paid.
        ''' </summary>
        Public Sub Clear()
            ReceiptLines.Clear()
            Total = 0
            PaidCash = 0
            PaidCard = 0
            PaidBank = 0
            PaidVoucher = 0
            PaidAdvanced = 0
            PaidElectronicPoints = 0
            PaidOther1 = 0
            PaidOther2 = 0
            PaidOther3 = 0
            PaidOther4 = 0
        End Sub
    End Class

    ''' <summary>
    ''' One line of a cash receipt. Price is the unit price with VAT; VATValue is a fraction (0.2 for
    ''' 20%). The Item* fields carry the marking data of a labelled item. A text line (IsText) is
    ''' printed as free text.
    ''' </summary>
    Public Class ReceiptLine
        Public Property Code As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property PrintName As String = String.Empty
        Public Property Quantity As Double
        Public Property Measure As String = String.Empty
        Public Property Barcode1 As String = String.Empty
        Public Property Catalog1 As String = String.Empty
        Public Property Price As Double
        Public Property VATCode As String = String.Empty
        Public Property VATValue As Double
        Public Property ItemDescription As String = String.Empty
        Public Property GoodType As Integer
        Public Property PaymentType As Integer
        Public Property IsText As Boolean
        Public Property ItemLabelType As Integer
        Public Property ItemGTIN As String = String.Empty
        Public Property ItemIdentifier As String = String.Empty
        Public Property ItemSerial As String = String.Empty
        Public Property ItemPrefix As String = String.Empty
    End Class

    ''' <summary>
    ''' A document a fiscal receipt is printed for: the document itself (OperType, Acct, Total),
    ''' the document it reverses (SourceOpertype, SourceAcct) and, for a refund, the refund
    ''' parameters and the unique sale number.
    ''' </summary>
    Public Class ReceiptSource
        Public Property Acct As Integer
        Public Property OperType As TOperType
        Public Property Total As Double
        Public Property SourceAcct As Integer
        Public Property SourceOpertype As TOperType
        Public Property RefundParameters As RefundParameters
        Public Property UniqueSerialNumber As String = String.Empty
    End Class

    ''' <summary>
    ''' A receipt of a fiscal device (a row of ecrreceipts once printed): its type, the documents it
    ''' was printed for, and what the device gave back (receipt number, date, device ID).
    ''' Description holds the unique sale number where the country needs one.
    ''' </summary>
    Public Class ECRReceipt
        Public Property ReceiptType As DeviceManagerSettings.CommonEnums.ReceiptTypes
        Public ReadOnly Property SourceDocs As New List(Of ReceiptSource)
        Public Property ReceiptID As Integer
        Public Property ReceiptDate As Date
        Public Property ECRID As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property ExternalInvoiceNumber As Integer
        Public Property ExternalInvoiceDate As Date
    End Class

End Namespace
