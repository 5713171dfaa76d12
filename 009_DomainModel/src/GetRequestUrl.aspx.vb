' Writes only the host name of the requested URL to the response.
Public Partial Class GetRequestUrl
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write(Request.Url.Host)
    End Sub

End Class
