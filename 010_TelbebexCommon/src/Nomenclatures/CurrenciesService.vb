Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>Reads the currencies table as a list of WarehousePro.Entities.Currency.</summary>
    Public Class CurrenciesService
        Private ReadOnly m_dbApplication As Database

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            m_dbApplication = dbApp
        End Sub

        ''' <summary>The currencies not deleted, by ID.</summary>
        Public Function GetAllCurrencies() As List(Of WarehousePro.Entities.Currency)
            Dim result As New List(Of WarehousePro.Entities.Currency)
            ' Each read goes to the application database only; the query skips deleted rows,
            ' orders them by ID, and reads the first result set.
            Dim table As DataTable = m_dbApplication.ExecuteDataset(
                "SELECT ID, Currency, Description, ExchangeRate FROM currencies WHERE Deleted = 0 ORDER BY ID").Tables(0)
            For Each row As DataRow In table.Rows
                ' A NULL ExchangeRate becomes 1.0, so that currency counts one to one with the
                ' default. A NULL Currency or Description becomes an empty string through
                ' DBNull.ToString.
                result.Add(New WarehousePro.Entities.Currency With {
                    .ID = CInt(row("ID")),
                    .Name = row("Currency").ToString(),
                    .Description = row("Description").ToString(),
                    .ExchangeRate = If(IsDBNull(row("ExchangeRate")), 1.0, CDbl(row("ExchangeRate")))})
            Next
            ' With no rows, the list comes back empty rather than Nothing.
            Return result
        End Function
    End Class

End Namespace
