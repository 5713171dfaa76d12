' Handles setup of the database configuration. The upload panel lets a localhost user post an
' app.config, which btnUpload_Click saves to the configured path before rebuilding m_usrData.
' Page_PreRender runs later in the same request and checks the database type, connection, version
' and extension in that order. It redirects to the store only when all of them pass.
Public Partial Class _Default
    Inherits PageBase

#Region " On Page Init "

    ''' <summary>
    ''' PageBase's OnPreInit is never called for this page; only the messages' resources are set.
    ''' </summary>
    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        ' Only the message lookup is prepared here. The upload handler uses it for its alert
        ' texts.
        m_locator = New System.Resources.ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)
    End Sub

#End Region

    Protected Sub btnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpload.Click
        Dim fname As String

        If Not Me.Request.IsLocal Then
            lblAlert.Visible = True
            lblOperationAlert.Text = "This operation is allowed only from <b>localhost</b>!"
        ElseIf (upl.HasFile) Then
            ' Keeps the text after the last backslash, because a client may send a full path. For
            ' example, C:\tmp\App.config gives App.config, which then passes the lowercase
            ' comparison.
            fname = upl.PostedFile.FileName.Substring(upl.PostedFile.FileName.LastIndexOf("\") + 1)
            ' Rejected unless the file is named app.config, whatever content type the browser gives.
            If (fname.ToLower <> "app.config") Then
                lblAlert.Visible = True
                lblAlert.Text = m_locator.GetString("strAlertStoreImageFile")
                Return
            End If
            upl.PostedFile.SaveAs(Server.MapPath(WebCommon.GetAppConfigPath()))
            ' Replacing m_usrData after the save means Page_PreRender tests the object built after
            ' the upload.
            m_usrData = New UserData(True)
            If (m_usrData.userConfiguration.DatabaseType = Telbebex.Common.TDBAccessType.dbUnknown) Then
                lblAlert.Text = m_locator.GetString("strUnknownDB")
                lblAlert.Visible = True
            End If
        Else
            lblAlert.Visible = True
            lblAlert.Text = m_locator.GetString("strAlertStoreImageFile")
        End If
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strDBVersion As String = String.Empty
        Dim neededVersion As String = System.Configuration.ConfigurationManager.AppSettings("dbVersion")
        Dim dbManager As DataContext.DataContextManager = New DataContext.DataContextManager(m_usrData)

        ' The first failing check decides the message, and later checks are skipped. The
        ' addNewConfigFile query key shows the upload panel even when the setup works. A failed
        ' extension check leaves the panel hidden.
        If m_usrData.userConfiguration.DatabaseType = Telbebex.Common.TDBAccessType.dbUnknown _
        Or (Not Request.QueryString("addNewConfigFile") Is Nothing) Then
            uploadPanel.Visible = True
        ElseIf Not m_usrData.userDatabase.TestConnection() Then
            lblAlert.Visible = True
            lblAlert.Text = Resources.Dictionary.noConnection
            uploadPanel.Visible = True
        ElseIf Not dbManager.CheckDBVersion(neededVersion, strDBVersion) Then
            lblAlert.Visible = True
            lblAlert.Text = String.Format(Resources.Dictionary.wrongDBVersion, strDBVersion, neededVersion)
            uploadPanel.Visible = True
        ElseIf Not dbManager.CheckDBExtension() Then
            lblAlert.Visible = True
            lblAlert.Text = Resources.Dictionary.strInstallMessageInstalationFailed
        Else
            Response.Redirect("~/Store/Default.aspx")
        End If
    End Sub
End Class
