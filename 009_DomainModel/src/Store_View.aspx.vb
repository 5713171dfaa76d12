' Shows the stored HTML of the e-commerce page named by the pid query string, sending the user to
' Default.aspx when no such page exists.
Imports DomainModel

Partial Public Class Store_ViewPage
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Id As Integer = 0

        If Not Request.QueryString("pid") Is Nothing Then
            Integer.TryParse(Request.QueryString("pid"), Id)
            Dim page As New ECommercePage(m_usrData.userDatabase, CStr(Id))
            If page.ID > 0 Then
                pageContent.InnerHtml = page.PageHtml
            Else
                ' False lets the request finish instead of ending it at once.
                Response.Redirect("Default.aspx", False)
            End If
        End If
    End Sub

End Class
