''' <summary>
''' The administration's sign-out (Store/Admin/Logout.aspx): the menu's Exit, and where Site.Master
''' sends a user whose level may not open a page. It forgets the signed-in user and shows the
''' sign-in page.
''' </summary>
Partial Public Class Store_Admin_Logout
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Session.Remove("userID")
        Session.Remove("UserLevel")
        Response.Redirect("Login.aspx", False)
    End Sub

End Class
