Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>Reads the users table as a list of WarehousePro.Entities.User.</summary>
    Public Class UsersService
        Private ReadOnly m_dbReplication As Database

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            ' When dbRepl is Nothing, the reads fall back to the application database. Every query
            ' of this class goes through this one field.
            m_dbReplication = If(dbRepl, dbApp)
        End Sub

        ''' <summary>The users not deleted, by name.</summary>
        Public Function GetAllUsers() As List(Of WarehousePro.Entities.User)
            Dim result As New List(Of WarehousePro.Entities.User)
            ' The WHERE and ORDER BY clauses leave out rows whose Deleted is not 0 and make the
            ' list order the Name order. Tables(0) is the single result set of the SELECT.
            Dim table As DataTable = m_dbReplication.ExecuteDataset(
                "SELECT ID, Name, UserLevel FROM users WHERE Deleted = 0 ORDER BY Name").Tables(0)
            For Each row As DataRow In table.Rows
                ' A NULL UserLevel becomes level 0. ID and UserLevel go through CInt, so a value
                ' outside the Integer range throws an OverflowException instead of being added.
                result.Add(New WarehousePro.Entities.User With {
                    .UserID = CInt(row("ID")),
                    .Name = row("Name").ToString(),
                    .UserLevel = CType(If(IsDBNull(row("UserLevel")), 0, CInt(row("UserLevel"))), UserLevel)})
            Next
            Return result
        End Function
    End Class

End Namespace
