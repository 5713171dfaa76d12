Imports Telbebex.Common

''' <summary>
''' The administration's sign-in (Store/Admin/Login.aspx), where Site.Master sends a visitor with no
''' Session("userID"). A user of the warehouse signs in with the name and password of the users
''' table (the password compared in the encrypted form the warehouse stores); the session then holds
''' the user's ID and UserLevel, which the master page reads (level 0 reaches only reports, help,
''' about and logout).
''' </summary>
Partial Public Class Store_Admin_Login
    Inherits PageBase

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents lblAlert As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tbUser As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents tbPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnLogin As Global.System.Web.UI.WebControls.Button

    Protected Sub btnLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogin.Click
        Dim users As DataTable = m_usrData.userDatabase.ExecuteDataset( _
            "SELECT ID, UserLevel FROM users WHERE Name = ? AND Password = ? AND Deleted = 0", _
            tbUser.Text.Trim(), Crypto.EncryptText(tbPassword.Text)).Tables(0)

        If users.Rows.Count = 0 Then
            lblAlert.Text = Resources.Dictionary.invalidUser
            lblAlert.Visible = True
            Return
        End If

        Session("userID") = CInt(users.Rows(0)("ID"))
        Session("UserLevel") = If(IsDBNull(users.Rows(0)("UserLevel")), 0, CInt(users.Rows(0)("UserLevel")))
        ' Level 0 may only open the reports; every other level starts at the galleries.
        Response.Redirect(If(CInt(Session("UserLevel")) = UserLevel.User, "Reports.aspx", "Default.aspx"), False)
    End Sub

End Class
