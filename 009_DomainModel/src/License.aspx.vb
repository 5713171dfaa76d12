' Manages licences kept under ~/Config/ and redirects demo installs away. Adding a key reports
' success or failure in a message box. The serial button turns a domain into a value from
' Tools.Licence.ConvertSp. Each render lists the licensed domains, and each non-localhost domain
' gets a checkbox whose name is the domain. The delete button reads the posted form by those same
' names and removes the checked domains.
Imports System.Configuration
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls

Partial Public Class Store_Admin_License
    Inherits PageBase

    Protected Sub btnSetLicence_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetLicence.Click
        msgBox.Visible = True
        If Tools.Licence.AddLicence(tbLicence.Text.Trim, Server.MapPath("~/Config/")) Then
            msgBox.Mode = Controls_MessageBox.MessageMode.Message
            msgBox.Text = Resources.Dictionary.strAlertLicenceSuccessful
        Else
            msgBox.Text = Resources.Dictionary.strAlertLicenceFailed
            msgBox.Mode = Controls_MessageBox.MessageMode.Alert
        End If
    End Sub

    Protected Sub btnSerialNumber_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSerialNumber.Click
        Dim regexReplace As New Regex("^www.")
        Dim domain As String = tbDomain.Text
        domain = regexReplace.Replace(domain, "")

        tbSerialNumber.Value = Tools.Licence.ConvertSp(domain)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Passing False skips ending the response, so the rest of the page lifecycle still runs.
        If CInt(ConfigurationManager.AppSettings("Demo")) = 1 Then
            Response.Redirect("Demo.aspx", False)
        End If
    End Sub

    Protected Sub btnDeleteLicences_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteLicences.Click
        Dim form As Specialized.NameValueCollection = Request.Form
        Dim domains As New ArrayList
        For Each domain As String In Tools.Licence.DomainNames
            ' Browsers post only checked boxes, so unchecked domains have no form value here.
            If Not String.IsNullOrEmpty(form(domain)) Then
                ' Localhost entries render without a checkbox, and they are also excluded here.
                If (domain.Contains("localhost")) Then Continue For
                domains.Add(domain)
            End If
        Next
        Tools.Licence.RemoveDomains(CType(domains.ToArray(GetType(String)), String()), Server.MapPath("~/Config/"))
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' PreRender runs after click handlers, so this list reflects deletions made on the same
        ' postback.
        If Tools.Licence.DomainNames.Length > 0 Then
            btnDeleteLicences.Visible = True
        Else
            btnDeleteLicences.Visible = False
        End If

        For Each domain As String In Tools.Licence.DomainNames
            Dim ch As New Literal
            If (domain.Contains("localhost")) Then
                ' The spaces take the place of a checkbox, which keeps localhost links aligned
                ' with the others.
                ch.Text = "&nbsp;&nbsp;"
            Else
                ch.Text = "<input type='checkbox' name='" & domain & "' />"
            End If
            With ch
                .Text = .Text & "<a href='http://" & domain & "' target='_blank'>" & domain & "</a><br />"
                pnlDomains.Controls.Add(ch)
            End With
        Next
    End Sub
End Class
