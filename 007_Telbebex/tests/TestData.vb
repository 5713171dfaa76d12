Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

''' <summary>
''' The warehouse database as .ci/db.sh makes it (MariaDB, schema loaded); the environment variables
''' TELBEBEX_DB_HOST/_USER/_PASSWORD/_NAME point elsewhere.
''' </summary>
Friend Module TestData

    Public Function Setting(ByVal name As String, ByVal defaultValue As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function

    ''' <summary>
    ''' Opens the test database. The tests begin behind the security key check: no key is attached here, so the
    ''' licence's block data is emptied first, in the tests' own code (the program's own start keeps the check).
    ''' </summary>
    Public Function OpenDatabase() As Database
        Telbebex.OfflineLicense.BlockData = String.Empty
        Return New Database(Setting("TELBEBEX_DB_HOST", "127.0.0.1"), Setting("TELBEBEX_DB_USER", "telbebex"),
                            Setting("TELBEBEX_DB_PASSWORD", "telbebex"), Setting("TELBEBEX_DB_NAME", "telbebex"),
                            Database.DatabaseTypes.MySQL)
    End Function

    ''' <summary>The settings with which the main window opens the test database, for the user.</summary>
    Public Function MainWindowConfig(ByVal userID As Integer) As Setup.Configuration
        Return New Setup.Configuration() With {.ActiveUserID = userID, .DatabaseType = Common.TDBAccessType.MySQL,
            .ServerName = Setting("TELBEBEX_DB_HOST", "127.0.0.1"), .UserName = Setting("TELBEBEX_DB_USER", "telbebex"),
            .UserPassword = Setting("TELBEBEX_DB_PASSWORD", "telbebex"), .DatabaseName = Setting("TELBEBEX_DB_NAME", "telbebex")}
    End Function

    ''' <summary>The main window over the test database for the user, its databases opened, shown.</summary>
    Public Function OpenMainWindow(ByVal userID As Integer) As MainForm
        Dim main As New MainForm(MainWindowConfig(userID))
        Xunit.Assert.True(main.OpenDatabases())
        main.Show()
        Return main
    End Function

    ''' <summary>A number no other test run uses, for the rows a test writes.</summary>
    Public Function UniqueNumber() As Integer
        Return 100000000 + New Random().Next(0, 900000000)
    End Function

    Public Function NewFolder() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "telbebex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>Inserts a row whose first value is a code of its own (vatgroups: name); its ID.</summary>
    Private Function Insert(ByVal db As Database, ByVal table As String, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        db.ExecuteNonQuery(sql, values)
        Dim byName As Boolean = (table = "vatgroups")
        Return CInt(db.ExecuteScalar("SELECT MAX(ID) FROM " & table & " WHERE " & If(byName, "Name", "Code") & " = ?", If(byName, values(1), values(0))))
    End Function

    ''' <summary>A user of its own (code and name from key); its ID.</summary>
    Public Function AddUser(ByVal db As Database, ByVal key As Integer) As Integer
        Return Insert(db, "users", "INSERT INTO users (Code, Name) VALUES (?, ?)", "U" & key, "Cashier " & key)
    End Function

    ''' <summary>
    ''' A saved sale (OperType 2, document number key) of two goods at 20% VAT, prices with VAT:
    ''' 2 x 1.50 of "Bread" and 1 x 4.20 of "Cheese", total 7.20; by the user, to a partner, at a
    ''' location of its own.
    ''' </summary>
    Public Sub AddSale(ByVal db As Database, ByVal key As Integer, ByVal userID As Integer)
        Dim vatGroup As Integer = Insert(db, "vatgroups", "INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "B", "VAT " & key, 20)
        Dim partner As Integer = Insert(db, "partners", "INSERT INTO partners (Code, Company) VALUES (?, ?)", "P" & key, "Client " & key)
        Dim location As Integer = Insert(db, "objects", "INSERT INTO objects (Code, Name) VALUES (?, ?)", "O" & key, "Shop " & key)
        For Each good As Object() In {New Object() {"G1-" & key, "Bread", 2.0, 1.5}, New Object() {"G2-" & key, "Cheese", 1.0, 4.2}}
            Dim goodID As Integer = Insert(db, "goods", "INSERT INTO goods (Code, Name, Name2, PriceOut2, TaxGroup) VALUES (?, ?, ?, ?, ?)",
                                           good(0), good(1), good(1), good(3), vatGroup)
            db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceOut, VATOut, UserID) " &
                               "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                               CInt(TOperType.Sale), key, goodID, partner, location, userID, good(2), -1, good(3), 0, userID)
        Next
    End Sub

    ''' <summary>Removes what AddUser, AddSale and the printing wrote under key.</summary>
    Public Sub Remove(ByVal db As Database, ByVal key As Integer)
        db.ExecuteNonQuery("DELETE FROM operations WHERE Acct = ?", key)
        db.ExecuteNonQuery("DELETE FROM ecrreceipts WHERE Acct = ?", key)
        db.ExecuteNonQuery("DELETE FROM goods WHERE Code IN (?, ?)", "G1-" & key, "G2-" & key)
        db.ExecuteNonQuery("DELETE FROM vatgroups WHERE Name = ?", "VAT " & key)
        db.ExecuteNonQuery("DELETE FROM partners WHERE Code = ?", "P" & key)
        db.ExecuteNonQuery("DELETE FROM objects WHERE Code = ?", "O" & key)
        db.ExecuteNonQuery("DELETE FROM users WHERE Code = ?", "U" & key)
    End Sub

End Module
