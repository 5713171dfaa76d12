Imports Telbebex.Data
Imports Xunit

Namespace Data

    ''' <summary>
    ''' The warehouse database as .ci/db.sh makes it (MariaDB, schema loaded); the environment
    ''' variables TELBEBEX_DB_HOST/_USER/_PASSWORD/_NAME point elsewhere.
    ''' </summary>
    Friend Module TestDatabase

        ''' <summary>
        ''' A variable that is unset or empty gives the default.
        ''' </summary>
        Public Function Setting(ByVal name As String, ByVal defaultValue As String) As String
            Dim value As String = Environment.GetEnvironmentVariable(name)
            Return If(String.IsNullOrEmpty(value), defaultValue, value)
        End Function

        ''' <summary>
        ''' Each call opens a new MySQL Database from the four settings. The tests dispose it with
        ''' Using.
        ''' </summary>
        Public Function Open() As Database
            Return New Database(Setting("TELBEBEX_DB_HOST", "127.0.0.1"), Setting("TELBEBEX_DB_USER", "telbebex"),
                                Setting("TELBEBEX_DB_PASSWORD", "telbebex"), Setting("TELBEBEX_DB_NAME", "telbebex"),
                                Database.DatabaseTypes.MySQL)
        End Function

        ''' <summary>A number no other test run uses, for the rows a test writes.</summary>
        Public Function UniqueNumber() As Integer
            ' Next excludes its upper bound, so results run from 100000000 to 999999999: always
            ' nine digits and within Integer.
            Return 100000000 + New Random().Next(0, 900000000)
        End Function

    End Module

    ''' <summary>
    ''' Each test runs SQL Server–style text through Database against MySQL (? parameters, brackets,
    ''' GETDATE, TOP, ISNULL, CONVERT, CAST, DATEPART) and checks the rows. Every test tags its rows
    ''' with UniqueNumber and deletes them in a Finally.
    ''' </summary>
    Public Class DataTests

        <Fact>
        Public Sub ParametersGoInOrder_BracketsAndGetdateFitMySql()
            ' The cash book line of DeviceManagerForm: `?` values in order, [Date]/[Desc], GETDATE().
            Using db As Database = TestDatabase.Open()
                ' The ObjectID is unique to this run, so the select and the delete find only this
                ' row.
                Dim objectID As Integer = TestDatabase.UniqueNumber()
                Dim day As New Date(2024, 3, 15)
                ' The seven ? marks take the seven values after the text by position. GETDATE()
                ' fills UserRealTime from the server's clock.
                db.ExecuteNonQuery("INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())",
                                   day, "Pay in", 5, -1, 12.5, objectID, 7)
                Try
                    Dim row As DataRow = db.ExecuteDataset("SELECT [Date], [Desc], OperType, Sign, Profit, UserID, UserRealTime FROM cashbook WHERE ObjectID = ?",
                                                           objectID).Tables(0).Rows(0)
                    Assert.Equal(day, CDate(row("Date")))
                    Assert.Equal("Pay in", CStr(row("Desc")))
                    Assert.Equal(5, CInt(row("OperType")))
                    Assert.Equal(-1, CInt(row("Sign")))
                    Assert.Equal(12.5, CDbl(row("Profit")))
                    Assert.Equal(7, CInt(row("UserID")))
                    ' A window of five minutes either side allows for the server's clock differing
                    ' from the test machine's.
                    Assert.InRange(CDate(row("UserRealTime")), Date.Now.AddMinutes(-5), Date.Now.AddMinutes(5))
                Finally
                    db.ExecuteNonQuery("DELETE FROM cashbook WHERE ObjectID = ?", objectID)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub RolledBackTransactionLeavesNothing()
            ' The "AP" prefix and the number make a key that only this run writes.
            Dim key As String = "AP" & TestDatabase.UniqueNumber()
            Using db As Database = TestDatabase.Open()
                db.BeginTransaction()
                db.ExecuteNonQuery("INSERT INTO nextacct (NextAcct) VALUES (?)", key)
                ' A nested Begin joins the running transaction.
                db.BeginTransaction()
                db.ExecuteNonQuery("INSERT INTO applicationlog (Message, UserID, UserRealTime) VALUES (?, ?, GETDATE())", key, 1)
                ' This commit ends only the nested Begin. The rollback after it undoes both
                ' inserts, as the two counts of 0 show.
                db.CommitTransaction()
                db.RollBackTransaction()

                Assert.Equal(0, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM nextacct WHERE NextAcct = ?", key)))
                Assert.Equal(0, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM applicationlog WHERE Message = ?", key)))
            End Using
        End Sub

        <Fact>
        Public Sub TopInSubqueryBecomesLimit()
            ' InputControl's serial number of the newest input-control row of a good.
            Using db As Database = TestDatabase.Open()
                ' The run's goodID tags both operations rows so the subquery sees only them.
                Dim goodID As Integer = TestDatabase.UniqueNumber()
                Dim lotIDs As New List(Of Integer)
                For Each serial As String In New String() {"OLD-" & goodID, "NEW-" & goodID}
                    ' Nothing is passed for both dates, so they are stored as NULL.
                    db.ExecuteNonQuery("INSERT INTO lots (SerialNo, EndDate, ProductionDate, Location) VALUES (?, ?, ?, ?)", serial, Nothing, Nothing, "A1")
                    ' Identity("lots") gives the ID of the row just inserted. It is kept for the
                    ' operation row and for the delete.
                    lotIDs.Add(db.Identity("lots"))
                    db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, LotID) VALUES (?, ?, ?, ?)", 40, 1, goodID, lotIDs(lotIDs.Count - 1))
                Next
                Try
                    ' Operations are ordered by ID descending, so TOP 1 picks the operation of the
                    ' second lot, NEW. MySQL has no TOP, so this passing shows it became LIMIT.
                    Dim serialNo As Object = db.ExecuteScalar("SELECT l.SerialNo AS SerialNo FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC)", 40, goodID)
                    Assert.Equal("NEW-" & goodID, CStr(serialNo))
                Finally
                    db.ExecuteNonQuery("DELETE FROM operations WHERE GoodID = ?", goodID)
                    ' Lots are deleted after the operations that point to them.
                    db.ExecuteNonQuery("DELETE FROM lots WHERE ID IN (?, ?)", lotIDs(0), lotIDs(1))
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub IsNullBecomesIfNull()
            ' RecalculatePriceIn's remaining quantity of a credit note's good; a NULL Sign counts 0.
            Using db As Database = TestDatabase.Open()
                Dim goodID As Integer = TestDatabase.UniqueNumber()
                ' The three rows give Qtty × Sign of 8 × 1, 3 × -1 and 2 × NULL.
                db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, Qtty, Sign, [Date]) VALUES (?, ?, ?, ?, ?, ?)", 1, 10, goodID, 8, 1, New Date(2024, 1, 1))
                db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, Qtty, Sign, [Date]) VALUES (?, ?, ?, ?, ?, ?)", 2, 11, goodID, 3, -1, New Date(2024, 1, 2))
                db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, Qtty, Sign, [Date]) VALUES (?, ?, ?, ?, ?, ?)", 2, 12, goodID, 2, Nothing, New Date(2024, 1, 3))
                Try
                    ' An array of values is bound in order, like separate arguments. The date and
                    ' Acct limits keep all three rows, so the sum is 8 − 3 + 0 = 5, where ISNULL
                    ' turns the NULL product into 0.
                    Dim remaining As Object = db.ExecuteScalar("SELECT SUM(ISNULL(Qtty * Sign, 0)) FROM operations WHERE GoodID = ? AND [Date] <= ? AND Acct <= ?", {goodID, New Date(2024, 1, 5), 12})
                    Assert.Equal(5.0, CDbl(remaining))
                Finally
                    db.ExecuteNonQuery("DELETE FROM operations WHERE GoodID = ?", goodID)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub ConvertCharStyle104GivesDayMonthYear()
            ' Payments.FillPaymentTable, with its table name and values.
            Using db As Database = TestDatabase.Open()
                ' Unique Acct for this run's payment row.
                Dim acct As Integer = TestDatabase.UniqueNumber()
                db.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, [Date], Type, EndDate, [Sign]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   acct, 2, 1, 10, -1, New Date(2024, 2, 1), 1, New Date(2024, 2, 29), 1)
                ' INSERT IGNORE keeps an existing type 1 as it is and adds it otherwise, so the
                ' join on pt.ID = payments.Type finds a row.
                db.ExecuteNonQuery("INSERT IGNORE INTO paymenttypes (ID, Name, PaymentMethod) VALUES (1, 'Cash', 0)")
                Try
                    Dim sql As String = "  " &
                        "SELECT payments.ID AS PaymentID, Acct, Opertype, PartnerID, Qtty, Mode, [Sign], CONVERT(char, EndDate, 104) AS EndDate, Type, payments.Date AS CurrentDate, TransactionNumber, pt.Name AS PaymentTypeName " &
                        "FROM payments, paymenttypes pt " &
                        "WHERE pt.ID = payments.Type AND Acct = ? AND OperType = ? " &
                        "ORDER BY payments.Mode, payments.Date, payments.ID"
                    ' With a table name as the second argument, the result table is named
                    ' "payments". The Acct is bound as a Long.
                    Dim ds As DataSet = db.ExecuteDataset(sql, "payments", CLng(acct), 2)
                    ' Style 104 is day.month.year with two-digit day and month, so 29 February
                    ' 2024 reads "29.02.2024".
                    Assert.Equal("29.02.2024", CStr(ds.Tables("payments").Rows(0)("EndDate")))
                Finally
                    db.ExecuteNonQuery("DELETE FROM payments WHERE Acct = ?", acct)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub CastTakesMySqlTypeNames()
            ' ChooseDocument_DBL's received invoices (CAST ... AS bigint), without a filter.
            Using db As Database = TestDatabase.Open()
                Dim acct As Integer = TestDatabase.UniqueNumber()
                ' Partner, object and operator IDs of 1 let the joins to partners, objects and
                ' users find rows. HAVING also needs partner 1 to have a non-empty Company.
                db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty) VALUES (?, ?, ?, ?, ?, ?, ?)", 1, acct, 1, 1, 1, 1, 2)
                db.ExecuteNonQuery("INSERT INTO documents (Acct, OperType, InvoiceNumber, InvoiceDate) VALUES (?, ?, ?, ?)", acct, 1, "0000000120", New Date(2024, 4, 1))
                Try
                    ' OperTypes 1 and 42 are formatted into the text rather than bound as
                    ' parameters.
                    Dim sqlSelect As String = String.Format("SELECT CAST(d.InvoiceNumber AS bigint) AS Document, p.Company AS Company, o.partnerID AS PartID, d.InvoiceDate AS DocDate," +
                        " obj.Name AS ObjectName, u.Name AS OperatorName, o.OperType AS OperType, MIN(o.Acct) AS Acct FROM documents d, operations o, partners p, objects obj, users u" +
                        " WHERE d.OperType = o.OperType AND d.Acct = o.Acct AND p.ID = o.PartnerID AND o.ObjectID = obj.ID" +
                        " AND o.OperatorID = u.ID AND (o.OperType = {0} OR o.OperType = {1})" +
                        " GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Company, obj.Name, o.OperType, o.partnerID, u.Name" +
                        " HAVING ISNULL(p.Company,'') <> ''" +
                        " ORDER BY d.InvoiceDate DESC", 1, 42)
                    ' The query itself has no Acct filter, so this run's row is picked out of the
                    ' DataTable with Select.
                    Dim documents As DataRow() = db.ExecuteDataset(sqlSelect).Tables(0).Select("Acct = " & acct)
                    ' Casting "0000000120" to bigint drops the leading zeros, giving 120.
                    Assert.Equal(120L, CLng(documents(0)("Document")))
                Finally
                    db.ExecuteNonQuery("DELETE FROM operations WHERE OperType = 1 AND Acct = ?", acct)
                    db.ExecuteNonQuery("DELETE FROM documents WHERE OperType = 1 AND Acct = ?", acct)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub DatepartWeekCountsWeeksFromMonday()
            ' CashBookForm's weekly totals: week 1 holds 1 January, weeks start on Monday.
            Using db As Database = TestDatabase.Open()
                ' The Desc text is unique to this run and keys both the select and the delete.
                Dim desc As String = "week-" & TestDatabase.UniqueNumber()
                ' 1 January 2023 is a Sunday, and 2 and 8 January are the Monday and Sunday of the
                ' following week. Each row adds a profit of 10.
                For Each day As Date In New Date() {#1/1/2023#, #1/2/2023#, #1/8/2023#}
                    db.ExecuteNonQuery("INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())",
                                       day, desc, 0, 1, 10, 0, 1)
                Next
                Try
                    Dim sqlString As String = "SELECT DATEPART(""ww"",Date) AS xWeek, YEAR(Date) AS xYear, " &
                        "SUM(CASE Sign WHEN - 1 THEN Profit ELSE 0 END) AS Expenses, " &
                        "SUM(CASE Sign WHEN 1 THEN Profit ELSE 0 END) AS Profits FROM cashbook" &
                        " WHERE [Desc] = ?" &
                        " GROUP BY DATEPART(""ww"",Date), YEAR(Date)" &
                        " ORDER BY YEAR(Date) DESC, DATEPART(""ww"",Date) DESC"
                    ' The results are ordered by week descending, so row 0 is week 2 with two rows
                    ' (20 in profits) and row 1 is week 1.
                    Dim rows As DataRowCollection = db.ExecuteDataset(sqlString, "total", desc).Tables("total").Rows
                    ' Sunday 1 January is week 1; Monday 2 January to Sunday 8 January is week 2.
                    Assert.Equal(2, rows.Count)
                    Assert.Equal(2, CInt(rows(0)("xWeek")))
                    Assert.Equal(20.0, CDbl(rows(0)("Profits")))
                    Assert.Equal(1, CInt(rows(1)("xWeek")))
                Finally
                    db.ExecuteNonQuery("DELETE FROM cashbook WHERE [Desc] = ?", desc)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub LostConnectionRaisesDatabaseConnectionException_AndTheNextCallReconnects()
            Dim key As String = "AP" & TestDatabase.UniqueNumber()
            ' Two connections are opened because the second one kills the first's server
            ' connection.
            Using db As Database = TestDatabase.Open(), other As Database = TestDatabase.Open()
                ' CONNECTION_ID gives the server's ID for db's connection. It is used by KILL and
                ' compared after the reconnect.
                Dim connectionID As Object = db.ExecuteScalar("SELECT CONNECTION_ID()")
                db.BeginTransaction()
                db.ExecuteNonQuery("INSERT INTO nextacct (NextAcct) VALUES (?)", key)
                other.ExecuteNonQuery("KILL CONNECTION " & CLng(connectionID))

                ' The first call after the kill throws DatabaseConnectionException rather than a
                ' driver error.
                Assert.Throws(Of DatabaseConnectionException)(Function() db.ExecuteScalar("SELECT COUNT(*) FROM users"))
                ' The transaction went with the connection: its commit fails, and nothing was kept.
                Assert.Throws(Of DatabaseConnectionException)(Sub() db.CommitTransaction())
                ' This call runs on a fresh connection, and the inserted key is not there.
                Assert.Equal(0, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM nextacct WHERE NextAcct = ?", key)))
                ' A different connection ID shows that db reconnected on its own.
                Assert.NotEqual(connectionID, db.ExecuteScalar("SELECT CONNECTION_ID()"))
            End Using
        End Sub

    End Class

End Namespace
