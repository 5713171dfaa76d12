Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Xunit

Namespace Data

    ''' <summary>
    ''' Round trips of Configuration: the settings file goes through SaveFile and a new
    ''' Configuration on the same path, and the per-user settings go through SaveChanges and Load
    ''' against the test database that TestDatabase opens.
    ''' </summary>
    Public Class ConfigurationTests

        <Fact>
        Public Sub SettingsFileSavedAndLoadedBack_OpensTheDatabase()
            ' Each run gets its own folder under the temp directory, named by a GUID, so runs
            ' never share a settings file; the Finally removes that whole folder.
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "telbebex-" & Guid.NewGuid().ToString("N"), "App.config")
            Try
                Dim config As New Configuration(path)
                ' The path has no file yet, so the database type reads as dbUnknown before
                ' anything is set.
                Assert.Equal(TDBAccessType.dbUnknown, config.DatabaseType)

                config.DatabaseType = TDBAccessType.MySQL
                config.ServerName = TestDatabase.Setting("TELBEBEX_DB_HOST", "127.0.0.1")
                config.DatabaseName = TestDatabase.Setting("TELBEBEX_DB_NAME", "telbebex")
                config.UserName = TestDatabase.Setting("TELBEBEX_DB_USER", "telbebex")
                config.UserPassword = TestDatabase.Setting("TELBEBEX_DB_PASSWORD", "telbebex")
                config.FPPrintSource = Configuration.TPrintReceiptSource.PrintToSmartPrinter
                ' SaveFile writes to the path given to the constructor, which is the file the
                ' second Configuration then reads.
                config.SaveFile()

                Dim loaded As New Configuration(path)
                Assert.Equal(TDBAccessType.MySQL, loaded.DatabaseType)
                Assert.Equal(Configuration.TPrintReceiptSource.PrintToSmartPrinter, loaded.FPPrintSource)
                ' Server, database, user and password must all come back from the file for
                ' CreateDatabase to connect with them.
                Using db As Database = loaded.CreateDatabase()
                    Assert.True(db.TestConnection())
                End Using

                ' Only the password changes, so a False from TestConnection (not an exception)
                ' shows the password in use is the one read back.
                loaded.UserPassword = "wrong"
                Using db As Database = loaded.CreateDatabase()
                    Assert.False(db.TestConnection())
                End Using
            Finally
                ' The existence check covers a run that failed before SaveFile made the folder;
                ' the recursive delete takes the file with it.
                If Directory.Exists(IO.Path.GetDirectoryName(path)) Then Directory.Delete(IO.Path.GetDirectoryName(path), True)
            End Try
        End Sub

        <Fact>
        Public Sub DatabaseSettingsSavedAndLoadedBack()
            ' A random user ID keeps the rows SaveChanges writes apart from real users and from
            ' other runs.
            Dim userID As Integer = TestDatabase.UniqueNumber()
            Using db As Database = TestDatabase.Open()
                Dim config As New Configuration() With {.ActiveUserID = userID}
                ' The old values are read first, so the Finally can write them back.
                config.Load(db)
                Dim oldLot As Boolean = config.Lot
                Dim oldPrecision As Integer = config.DecimalPlacesQuantity
                Try
                    config.Lot = Not oldLot
                    config.DecimalPlacesQuantity = 3
                    config.AdditionalColumns = Configuration.TAdditionalColumns.acStdCode Or Configuration.TAdditionalColumns.acStdNote
                    config.SavingDraft = Configuration.CheckMatching.No
                    ' Each setter marks the configuration changed, and SaveChanges clears the mark
                    ' once the values are written.
                    Assert.True(config.HasChanges)
                    config.SaveChanges(db)
                    Assert.False(config.HasChanges)

                    Dim loaded As New Configuration() With {.ActiveUserID = userID}
                    loaded.Load(db)
                    Assert.Equal(Not oldLot, loaded.Lot)
                    Assert.Equal(3, loaded.DecimalPlacesQuantity)
                    ' The quantity format follows the precision: 3 places gives "#,##0.000".
                    Assert.Equal("#,##0.000", loaded.StringFormatQuantity)
                    Assert.Equal(Configuration.TAdditionalColumns.acStdCode Or Configuration.TAdditionalColumns.acStdNote, loaded.AdditionalColumns)
                    Assert.Equal(Configuration.CheckMatching.No, loaded.SavingDraft)

                    ' The store rebuild of Operations_DBL reads the quantity precision itself: code 5 is 3 decimals.
                    Assert.Equal("5", CStr(db.ExecuteScalar("SELECT [Value] FROM configuration WHERE [key] = ? AND UserID = ? ORDER BY ID DESC", "configkey17", -1)))

                    ' The answers of one user are not another's.
                    Dim otherUser As New Configuration() With {.ActiveUserID = userID + 1}
                    ' A user with no rows of its own reads SavingDraft as Ask, not the No saved
                    ' for the test user.
                    otherUser.Load(db)
                    Assert.Equal(Configuration.CheckMatching.Ask, otherUser.SavingDraft)
                Finally
                    ' The precision is also kept under UserID -1, as the query above reads it, so
                    ' it has to be written back rather than only deleted with the user's rows.
                    config.Lot = oldLot
                    config.DecimalPlacesQuantity = oldPrecision
                    config.SaveChanges(db)
                    ' Removes every row kept under the test's own user ID.
                    db.ExecuteNonQuery("DELETE FROM configuration WHERE UserID = ?", userID)
                End Try
            End Using
        End Sub

    End Class

End Namespace
