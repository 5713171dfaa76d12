Imports Telbebex.Common
Imports Telbebex.Data
Imports Rights = Telbebex.Security.UserSecurity.Security
Imports Xunit

Namespace Security

    Public Class SecurityTests

        <Fact>
        Public Sub RightInUsersSecurityDisablesOnlyThatUsersCommand()
            Using db As Database = Data.TestDatabase.Open()
                Dim restrictedUser As Integer = Data.TestDatabase.UniqueNumber()
                Dim otherUser As Integer = restrictedUser + 1
                ' One row for the restricted user disables this control name, and a control with
                ' no row for the user reads as Available.
                db.ExecuteNonQuery("INSERT INTO userssecurity (UserID, ControlName, State) VALUES (?, ?, ?)",
                                   restrictedUser, "mnuEditPaysbtnPay", CInt(PermisionType.Disabled))
                Try
                    ' Rights keeps the database and the active user as shared state that must be
                    ' set before GetControlSetting. The overload that takes a user ID asks about
                    ' that user instead of the active one.
                    Rights.Database = db
                    Rights.ActiveUserID = restrictedUser
                    Assert.Equal(PermisionType.Disabled, Rights.GetControlSetting("mnuEditPaysbtnPay"))
                    Assert.Equal(PermisionType.Available, Rights.GetControlSetting("mnuEditPaysbtnEdit"))
                    Assert.Equal(PermisionType.Available, Rights.GetControlSetting(otherUser, "mnuEditPaysbtnPay"))
                Finally
                    db.ExecuteNonQuery("DELETE FROM userssecurity WHERE UserID = ?", restrictedUser)
                End Try
            End Using
        End Sub

    End Class

End Namespace
