' Loads a PDF named by the first two letters of the culture name into the help viewer, so a name
' "en-US" gives "Help/eCommerce_en.pdf".
Imports Telbebex.Common

Partial Public Class Store_Admin_Help
    Inherits PageBase

    Private m_currency As String

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        HelpViewer.Attributes.Add("src", "Help/eCommerce_" + CommonModule.GetCultureName(m_usrData.userConfiguration.Language, False).Substring(0, 2) + ".pdf")
    End Sub
End Class
