Imports System.Web.SessionState
Imports System.Resources


Partial Class Store_Admin_ConfigUpload
    Inherits PageBase
    Implements IRequiresSessionState

    Protected Sub btnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpload.Click
        Dim ResManager As New ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)
        If upl.HasFile Then
            ' Keeps only the text after the last backslash, so a posted name like
            ' C:\cfg\App.Config becomes App.Config; with no backslash LastIndexOf gives -1 and the
            ' whole name is kept.
            Dim path As String = upl.PostedFile.FileName.Substring(upl.PostedFile.FileName.LastIndexOf("\") + 1)
            ' The name check ignores case, and a file with any other name only shows a warning and
            ' is not saved.
            If path.ToLower <> "app.config" Then
                msgBox.Visible = True
                msgBox.Text = ResManager.GetString("strAlertStoreImageFile")
                msgBox.Mode = Controls_MessageBox.MessageMode.Warning
            Else
                upl.PostedFile.SaveAs(Server.MapPath(WebCommon.GetAppConfigPath))
                ' The session and these cache entries are dropped after the overwrite, so no value
                ' held from the previous configuration survives it.
                Session.Clear()
                Session.Abandon()
                Cache.Remove("CheckDatabase")
                Cache.Remove("dsConfiguration")
                Cache.Remove("nGoods")
                Cache.Remove("GoodGroups")
                Cache.Remove("nAdminGoods")
                Response.Redirect("~/Default.aspx")
            End If
        End If
    End Sub

    Protected Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Passing False lets the current request finish instead of being ended at once.
        Response.Redirect("Config.aspx", False)
    End Sub

End Class
