' Lets an administrator browse, add, edit and delete advertising banners through a single FormView
' bound to the rows that Banners.GetAllBanners returns. Page_Load creates the shared _banners
' helper on every request, before any FormView event runs, and every handler that changes the data
' or the mode ends by calling FormViewDataBind so the templates show fresh rows. Insert and update
' first check and save any uploaded image, and only then build a Banner from the form with
' InitBannerInfo and hand it to CreateBanner or SaveBanner. DataBound and PreRender then adjust
' how the keyword and date fields are shown.
Imports PageModel

Partial Class Store_Admin_Banners
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Dim _banners As Banners
    ''' <summary>
    ''' Upper limit that InitBannerInfo applies to the position typed by the user.
    ''' </summary>
    Private MAX_BANNER_POSITION As Byte = 20

    ''' <summary>
    ''' Loads every banner again and rebinds, so the FormView's paging and current mode decide which
    ''' row is shown.
    ''' </summary>
    Private Sub FormViewDataBind()
        bannersFormView.DataSource = _banners.GetAllBanners(m_usrData.userDatabase)
        bannersFormView.DataBind()
    End Sub

    ''' <summary>
    ''' Reads the controls of the current template, so it only works in Insert or Edit mode, where
    ''' these TextBoxes exist. Date.Parse and CInt throw on text that is not a date or a number. The
    ''' insert handler passes the new image path; the update handler passes nothing, so ImageUrl is
    ''' left as an empty string.
    ''' </summary>
    Private Function InitBannerInfo(Optional nextBannerPath As String = "") As Banner
        Dim tbUrl As TextBox = CType(bannersFormView.FindControl("tbUrl"), TextBox)
        Dim tbDescription As TextBox = CType(bannersFormView.FindControl("tbDescription"), TextBox)
        Dim tbImpressions As TextBox = CType(bannersFormView.FindControl("tbImpressions"), TextBox)
        Dim tbCompany As TextBox = CType(bannersFormView.FindControl("tbCompany"), TextBox)
        Dim tbContactPerson As TextBox = CType(bannersFormView.FindControl("tbContactPerson"), TextBox)
        Dim tbAddress As TextBox = CType(bannersFormView.FindControl("tbAddress"), TextBox)
        Dim tbTelephone As TextBox = CType(bannersFormView.FindControl("tbTelephone"), TextBox)
        Dim tbEmail As TextBox = CType(bannersFormView.FindControl("tbEmail"), TextBox)
        Dim tbExpiredDate As TextBox = CType(bannersFormView.FindControl("tbExpiredDate"), TextBox)
        Dim tbPosition As TextBox = CType(bannersFormView.FindControl("tbPosition"), TextBox)
        Dim expiredDate As DateTime = Date.Parse(tbExpiredDate.Text)
        Dim keywordList As DropDownList = CType(bannersFormView.FindControl("cmbKeyword"), DropDownList)

        If Not (tbUrl.Text.Trim.StartsWith("http://") OrElse tbUrl.Text.Trim.StartsWith("https://")) Then
            tbUrl.Text = "http://" & tbUrl.Text
        End If
        ' Caps the position, e.g. 35 is written back to the TextBox as 20, and Position then reads
        ' that value.
        If CInt(tbPosition.Text) > MAX_BANNER_POSITION Then
            tbPosition.Text = CStr(MAX_BANNER_POSITION)
        End If

        Dim keyword As Object
        ' Dropdown value 0 stores no keyword, which CStr turns into Nothing; any other value
        ' stores "1". bannersFormView_DataBound maps these back as DBNull to 0 and non-null to 1.
        If CDbl(keywordList.SelectedValue) = 0 Then
            keyword = Nothing
        Else
            keyword = "1"
        End If
        Dim bannerInfo As New Banner With {.BannerID = CInt(bannersFormView.SelectedValue), _
                       .NavigateUrl = "", _
                       .Url = tbUrl.Text, _
                       .ImageUrl = nextBannerPath, _
                       .Description = tbDescription.Text, _
                       .Impressions = CInt(tbImpressions.Text), _
                       .Company = tbCompany.Text, _
                       .ContactPerson = tbContactPerson.Text, _
                       .Telephone = tbTelephone.Text, _
                       .Address = tbAddress.Text, _
                       .Email = tbEmail.Text, _
                       .ExpiredDate = expiredDate, _
                       .Position = CInt(tbPosition.Text), _
                       .Keyword = CStr(keyword)}
        Return bannerInfo
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Created on every request because the ItemCommand, ItemInserting, ItemUpdating and
        ' ItemDeleting handlers all use it after Page_Load.
        _banners = New Banners(m_usrData.userDatabase)
        ' A missing Demo setting converts to 0, so the page then behaves normally.
        If CInt(Configuration.ConfigurationManager.AppSettings("Demo")) = 1 Then
            ' With endResponse True the response ends here, so no postback event handlers run
            ' after the redirect.
            Response.Redirect("Demo.aspx", True)
        Else
            ' On postbacks the FormView's own events rebind, so binding here as well would reset
            ' it before they run.
            If Not IsPostBack Then
                FormViewDataBind()
            End If
        End If
    End Sub

    Protected Sub bannersFormView_DataBound(sender As Object, e As EventArgs) Handles bannersFormView.DataBound
        ' DataItem is Nothing when no row is bound. The ReadOnly branch checks for that, but the
        ' Edit branch reads it directly.
        Dim drv As System.Data.DataRowView = CType(bannersFormView.DataItem, System.Data.DataRowView)
        Select Case (bannersFormView.CurrentMode)
            'case ReadOnly
            Case FormViewMode.ReadOnly
                Dim lblKeywordValue As Label = CType(bannersFormView.FindControl("lblKeywordValue"), Label)
                If Not drv Is Nothing Then
                    If IsDBNull(drv.Item("Keyword")) Then
                        lblKeywordValue.Text = "Standart"
                    Else
                        lblKeywordValue.Text = "Large"
                    End If
                End If
                'case Edit
            Case FormViewMode.Edit
                Dim keywordList As DropDownList = CType(bannersFormView.FindControl("cmbKeyword"), DropDownList)
                If IsDBNull(drv.Item("Keyword")) Then
                    keywordList.SelectedValue = CStr(0)
                Else
                    keywordList.SelectedValue = CStr(1)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Add only switches mode, because the Insert template needs no row. Cancel and Edit rebind so
    ''' the chosen template is filled from the data.
    ''' </summary>
    Protected Sub bannersFormView_ItemCommand(sender As Object, e As FormViewCommandEventArgs) Handles bannersFormView.ItemCommand
        Select Case (e.CommandName)
            Case "Add"
                bannersFormView.ChangeMode(FormViewMode.Insert)
            Case "Cancel"
                bannersFormView.ChangeMode(FormViewMode.ReadOnly)
                FormViewDataBind()
            Case "Edit"
                bannersFormView.ChangeMode(FormViewMode.Edit)
                FormViewDataBind()
        End Select
    End Sub

    Protected Sub bannersFormView_ItemDeleting(sender As Object, e As FormViewDeleteEventArgs) Handles bannersFormView.ItemDeleting
        ' SelectedValue is the data key of the row on the current page.
        _banners.DeleteBanner(m_usrData.userDatabase, CInt(bannersFormView.SelectedValue))
        FormViewDataBind()
    End Sub

    Protected Sub bannersFormView_ItemInserting(sender As Object, e As FormViewInsertEventArgs) Handles bannersFormView.ItemInserting
        Dim tbImage As FileUpload = CType(bannersFormView.FindControl("tbImage"), FileUpload)
        ' The name for the new image is fixed before any upload and is stored as ImageUrl even
        ' when no file is posted.
        Dim nextBannerPath As String = _banners.BannersPath & _banners.NextBannerName(m_usrData.userDatabase) & ".jpg"

        If tbImage.HasFile Then
            ' The image must be no larger than the maxImageSize setting and must have one of the
            ' allowed MIME types. Otherwise an alert is shown and the form stays in Insert mode.
            If tbImage.PostedFile.ContentLength _
            <= CInt(Configuration.ConfigurationManager.AppSettings("maxImageSize")) And _
            _banners.MimeTypes.Contains(tbImage.PostedFile.ContentType) = True Then
                Try
                    ' MapPath turns the virtual banner path into a disk path. The database keeps
                    ' the virtual form.
                    tbImage.SaveAs(Server.MapPath(nextBannerPath))
                Catch ex As Exception
                    messageBox.Visible = True
                    messageBox.Text = Resources.Dictionary.strAlertBannerSaveOperationFailed
                    messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                    ErrorReport.LogErrorEx(ex, Me.Page.Request.PhysicalPath)
                    Session("ErrorStoreAdmin") = ex.Message
                    ' Leaving here skips the database insert, so no row is created without its
                    ' image.
                    Exit Sub
                End Try
            Else
                messageBox.Visible = True
                messageBox.Text = Resources.Dictionary.strAlertStoreImageFile
                messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                Exit Sub
            End If
        End If

        Dim bannerInfo As Banner = InitBannerInfo(nextBannerPath)
        ' A failed create shows an alert, but the code below still returns to ReadOnly mode.
        If Not _banners.CreateBanner(m_usrData.userDatabase, bannerInfo) Then
            messageBox.Visible = True
            messageBox.Text = Resources.Dictionary.strAlertBannerSaveOperationFailed
            messageBox.Mode = Controls_MessageBox.MessageMode.Alert
        End If
        ' Goes back to the first page of the rebound list after an insert.
        bannersFormView.PageIndex = 0
        bannersFormView.ChangeMode(FormViewMode.ReadOnly)
        FormViewDataBind()
    End Sub

    Protected Sub bannersFormView_ItemUpdating(sender As Object, e As FormViewUpdateEventArgs) Handles bannersFormView.ItemUpdating
        Dim tbImage As FileUpload = CType(bannersFormView.FindControl("tbImage"), FileUpload)
        If tbImage.HasFile Then
            If tbImage.PostedFile.ContentLength _
            <= CInt(Configuration.ConfigurationManager.AppSettings("maxImageSize")) And _
            _banners.MimeTypes.Contains(tbImage.PostedFile.ContentType) Then
                Try
                    ' The new file replaces the old one at the same path, so the stored path does
                    ' not need to change.
                    Dim currentBannerFullPath As String = Server.MapPath(_banners.GetBannerPathByID(CInt(bannersFormView.SelectedValue)))
                    If System.IO.File.Exists(currentBannerFullPath) Then
                        System.IO.File.Delete(currentBannerFullPath)
                    End If
                    tbImage.SaveAs(currentBannerFullPath)
                Catch ex As Exception
                    messageBox.Visible = True
                    messageBox.Text = Resources.Dictionary.strAlertBannerSaveOperationFailed
                    messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                    ErrorReport.LogErrorEx(ex, Me.Page.Request.PhysicalPath)
                    Session("ErrorStoreAdmin") = ex.Message
                    Exit Sub
                End Try
            Else
                messageBox.Visible = True
                messageBox.Text = Resources.Dictionary.strAlertStoreImageFile
                messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                Exit Sub
            End If
        End If

        ' Runs only when no file was posted or the upload succeeded, because both failure branches
        ' exit above.
        Dim bannerInfo As Banner = InitBannerInfo()
        If Not _banners.SaveBanner(m_usrData.userDatabase, bannerInfo) Then
            messageBox.Visible = True
            messageBox.Text = Resources.Dictionary.strAlertBannerSaveOperationFailed
            messageBox.Mode = Controls_MessageBox.MessageMode.Alert
        End If
        bannersFormView.ChangeMode(FormViewMode.ReadOnly)
        FormViewDataBind()
    End Sub

    Protected Sub bannersFormView_ModeChanging(sender As Object, e As FormViewModeEventArgs) Handles bannersFormView.ModeChanging

    End Sub

    Protected Sub bannersFormView_PageIndexChanging(sender As Object, e As FormViewPageEventArgs) Handles bannersFormView.PageIndexChanging
        ' FormView does not change the page by itself when it has a custom data source, so the new
        ' index is set and the data is bound again.
        bannersFormView.PageIndex = e.NewPageIndex
        FormViewDataBind()
    End Sub

    Protected Sub bannersFormView_PreRender(sender As Object, e As EventArgs) Handles bannersFormView.PreRender

        ' With no banners there is nothing to show, so the page opens straight in Insert mode.
        If bannersFormView.PageCount = 0 Then
            bannersFormView.ChangeMode(FormViewMode.Insert)
            FormViewDataBind()
        Else
            Select Case (bannersFormView.CurrentMode)
                'case Edit
                Case FormViewMode.Edit
                    Dim tbExpiredDate As TextBox = CType(bannersFormView.FindControl("tbExpiredDate"), TextBox)
                    ' Keeps the first ten characters to drop any time part. Text shorter than ten
                    ' characters makes Substring throw.
                    tbExpiredDate.Text = tbExpiredDate.Text.Substring(0, 10)

                    Dim lblPublishDateValue As Label = CType(bannersFormView.FindControl("lblPublishDateValue"), Label)
                    lblPublishDateValue.Text = lblPublishDateValue.Text.Substring(0, 10)
                    'case ReadOnly
                Case FormViewMode.ReadOnly
                    ' In ReadOnly mode the same ten-character cut is applied to both date labels.
                    Dim lblExpiredDateValue As Label = CType(bannersFormView.FindControl("lblExpiredDateValue"), Label)
                    lblExpiredDateValue.Text = lblExpiredDateValue.Text.Substring(0, 10)

                    Dim lblPublishDateValue As Label = CType(bannersFormView.FindControl("lblPublishDateValue"), Label)
                    lblPublishDateValue.Text = lblPublishDateValue.Text.Substring(0, 10)
            End Select
        End If
    End Sub
End Class
