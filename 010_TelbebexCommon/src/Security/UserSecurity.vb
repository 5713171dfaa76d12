Imports Telbebex.Common

Namespace Security.UserSecurity

    ''' <summary>
    ''' The rights of the users on the commands and controls of the program, as the users' rights table
    ''' (userssecurity) holds them: one row per user and command name that is not available. A command
    ''' without a row is available, as PaymentsEditForm expects when the administrator set nothing.
    ''' </summary>
    ''' <remarks>The main window sets Database and ActiveUserID when a user logs in.</remarks>
    Public Class Security

        ''' <summary>The warehouse database the rights are read from.</summary>
        Public Shared Property Database As Data.Database

        ''' <summary>The user logged in to the program.</summary>
        Public Shared Property ActiveUserID As Integer

        ''' <summary>The right of the active user on a command or control (for example "mnuOperSales").</summary>
        Public Shared Function GetControlSetting(ByVal controlName As String) As PermisionType
            Return GetControlSetting(ActiveUserID, controlName)
        End Function

        ''' <summary>The right of a user on a command or control.</summary>
        Public Shared Function GetControlSetting(ByVal userID As Integer, ByVal controlName As String) As PermisionType
            Dim state As Object = Database.ExecuteScalar("SELECT State FROM userssecurity WHERE UserID = ? AND ControlName = ?", userID, controlName)
            If state Is Nothing OrElse IsDBNull(state) Then Return PermisionType.Available
            Return CType(CInt(state), PermisionType)
        End Function

    End Class

End Namespace
