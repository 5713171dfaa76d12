Imports Telbebex.Common.CommonModule

Namespace Nomenclatures

    ''' <summary>
    ''' The Mode of a row of the payments table: -1 a sum due (the obligation a document makes;
    ''' None is the debt line Operations.PatchPaymentTable writes), 1 a payment of it, 0 neither.
    ''' </summary>
    Public Enum PaymentMode
        Due = -1
        None = -1
        pmNone = 0
        Payment = 1
        ''' <summary>An outgoing (made) payment.</summary>
        pmOut = 1
    End Enum

    ''' <summary>One row of the payments table, as the payment forms pass it around.</summary>
    Public Structure Payment
        Public ID As Integer
        Public Acct As Long
        Public OperType As TOperType
        Public PartnerID As Integer
        Public UserID As Integer
        Public PaymentDate As Date
        ''' <summary>The due date, as the forms show it.</summary>
        Public EndDate As String
        Public PaymentMode As PaymentMode
        Public PaymentSign As Integer
        Public PaymentTypeID As Integer
        Public PaymentTypeName As String
        Public DebtSum As Double
        Public PaidSum As Double
        Public TransactionNumber As String
    End Structure

End Namespace
