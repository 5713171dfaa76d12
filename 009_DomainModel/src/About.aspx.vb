Imports PageModel
Imports System.Configuration

Partial Class Store_Admin_About
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Dim res As System.Resources.ResourceManager

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' Filled only on the first request; on postbacks the labels keep their text from view
            ' state. The &nbsp; entities render as spaces because Label text is output as HTML.
            Dim dbVer As String = CType(m_usrData.userDatabase.ExecuteScalar("Select Version FROM System"), String)
            lblAppVersion.Text = ConfigurationManager.AppSettings("appVersion")
            lblDBProperties.Text = "Database:" + m_usrData.userConfiguration.ServerName + "\" + m_usrData.userConfiguration.DatabaseName + _
                            "&nbsp;&nbsp;&nbsp; v" + dbVer
            lblBuildDateValue.Text = WebCommon.BuildDate.ToShortDateString
        End If
    End Sub
End Class
