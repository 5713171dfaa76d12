' Holds one payment row with its row number, partner, date, paid amounts, description and a list
' of group names.
Namespace Operations.PaymentsImport
Public Class ExternalPayment
    Public Property RowNumber As Integer
    Public Property PartnerID As Integer
    Public Property CompanyExt As String
    Public Property PaymentDate As DateTime
    Public Property PaidTotal As Double
    Public Property PaidBalance As Double
    Public Property Description As String
    Public Property PossibleGroups As List(Of String)
End Class
End Namespace
