Imports Telbebex.Common.CommonModule

Namespace WarehousePro.Entities

    ''' <summary>
    ''' A user (operator) as a list item (a row of the users table): GetTipsByOperatorForm lists
    ''' them in its operator combo, which shows the name.
    ''' </summary>
    Public Class User
        Public Property UserID As Integer
        Public Property Name As String
        Public Property UserLevel As UserLevel

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Namespace
