' Returns one partner's advance-payment total from the payments table, using the database object
' supplied to the constructor.
Imports Telbebex.Data
Imports Telbebex.Common

Namespace Operations
    Public Class PaymentsDBLayer

        Private dbApplication As Telbebex.Data.Database

        Public Sub New(ByVal dbApp As Telbebex.Data.Database)
            dbApplication = dbApp
        End Sub

        Function GetAdvancedPayment(ByVal partnerID As Integer) As Double
            Dim strSQLQuery As String

            ' Each matching row adds Qtty times Mode, and the two placeholders are bound by
            ' position: the advance-payment operation type first, then the partner.
            strSQLQuery = "SELECT SUM(Qtty * Mode) FROM payments WHERE [OperType] = ?" & _
                                            " AND PartnerID = ?"

            Dim totalQty As Double
            Try
                Dim totalCount As Object = dbApplication.ExecuteScalar(strSQLQuery, CInt(CommonModule.TOperType.AdvancePayment), _
                            partnerID)
                ' SUM returns NULL when no rows match, so the result is then zero.
                If totalCount IsNot Convert.DBNull Then
                    MINumericParse(totalCount.ToString(), totalQty)
                End If
            Catch ex As Exception
                ' A failed lookup is passed on to the caller.
                Throw
            End Try

            Return totalQty
        End Function

    End Class
End Namespace
