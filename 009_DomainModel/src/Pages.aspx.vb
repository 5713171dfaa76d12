' Code-behind for a store admin page that edits static site pages, manages their menu entries and
' maintains a folder of page images. On first load, Page_PreRender reads the "pid" and "mid" query
' values to fill the HTML editor and the menu edit boxes, and builds the page menu, the admin tree
' and the image tree. The button handlers write changes through the shared m_page object and then
' usually redirect back to this page so that PreRender rebuilds the view. The image handlers
' change files on disk and then rerun LoadTreeImages so the tree matches the folder.
Imports System.Web.UI.WebControls
Imports System.Web.Profile
Imports System.Web.UI
Imports System.IO
Imports System.Configuration
Imports System.Web.HttpContext
Imports System.Resources
Imports System.Collections.ObjectModel
Imports DomainModel

Partial Public Class Store_Admin_Pages
    Inherits PageBase

#Region " Constants"

    Private Const PAGE_IMAGES_DIR As String = "pageImages"

#End Region '" Constants"

#Region " m_page"

    ''' <summary>
    ''' Each request gets a fresh instance; the handlers set only the fields their domain call
    ''' needs. PreRender replaces it with a loaded page only on a first load that has "pid".
    ''' </summary>
    Private m_page As New DomainModel.ECommercePage

#End Region '" m_page"

#Region " Methods"

#Region " Protected"

    ''' <summary>
    ''' Writes the XHTML Transitional doctype ahead of everything the base class renders, so it is
    ''' the first line of the response.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        writer.WriteLine(
            "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">"
            )
        MyBase.Render(writer)
    End Sub

#End Region 'Protected

#Region " Overridable"

#End Region 'Overridable

#Region " Private"

    ''' <summary>
    ''' Gets the name of the directory or file specified by a pathname
    ''' </summary>
    ''' <param name="fullName">The pathname of the file or the directory</param>
    ''' <remarks>No physical I/O is performed</remarks>
    Private Function GetFileSysEntryName(ByVal fullName As String) As String
        ' With no separator LastIndexOf gives -1 and Substring(0) returns the whole string, e.g.
        ' "/site/a.png" gives "a.png" and "a.png" stays "a.png".
        Dim slashPosition As Integer = fullName.LastIndexOf(Path.DirectorySeparatorChar)
        Return fullName.Substring(slashPosition + 1)
    End Function

    ''' <summary>
    ''' Gets the substring from the specified string starting from the point
    ''' where the extensions delimeter is located in the full pathname of
    ''' the file.
    ''' </summary>
    ''' <param name="fullName">A full pathname of the file.</param>
    ''' <remarks>If the file has multiple extensions - only the last is extracted.
    ''' If no extensions exists in the specified string the return value
    ''' equals to the specified string and no error is returned.</remarks>
    Private Function GetFileExtension(ByVal fullName As String) As String
        ' The result keeps the dot, so "photo.tar.png" yields ".png" and the extension list is
        ' matched against dotted forms.
        Dim dotPosition As Integer = fullName.LastIndexOf(".")

        If dotPosition <> -1 Then
            Return fullName.Substring(dotPosition)
        Else
            ' A name with no dot, such as "README", comes back whole and so will not match any
            ' extension.
            Return fullName
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the image tree from the files currently in the pageImages folder, listing only
    ''' names whose extension is in the shared image-extension list.
    ''' </summary>
    Private Sub LoadTreeImages()
        Dim webImageExtensions As Collection = WebCommon.ImageExtensions
        Dim targetFolder As String = Server.MapPath("../images/pageImages")

        'get all files in the folder
        Dim fileEntries() As String = System.IO.Directory.GetFiles(targetFolder)

        treeImages.Nodes.Clear()

        'populate the tree with file entries for valid images only
        Dim fsEntry As String
        For Each fsEntry In fileEntries

            Dim fsEntryName As String = GetFileSysEntryName(fsEntry)

            If webImageExtensions.Contains(GetFileExtension(fsEntryName)) Then
                ' Each node's value is the folder path rather than the file path; deletion later
                ' combines the folder with the node text instead.
                Dim newNode As New TreeNode(fsEntryName, targetFolder)

                newNode.Target = "_blank"
                ' Clicking a name opens the image itself in a new window, while the checkbox marks
                ' it for deletion.
                newNode.NavigateUrl = "~/Store/images/pageImages/" & fsEntryName

                newNode.SelectAction = TreeNodeSelectAction.Select
                newNode.ImageUrl = "../images/image.png"

                newNode.ShowCheckBox = True
                treeImages.Nodes.Add(newNode)
            End If
        Next

        If treeImages.Nodes.Count = 0 Then
            ' The button is enabled only while the tree lists images.
            btnDelImages.Enabled = False
        Else
            btnDelImages.Enabled = True
        End If
    End Sub

#End Region 'Private

#Region " Events"

#Region " User Events"

#Region " Control Events"

#Region " Buttons"

    Protected Sub btnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnSubmit.Click

        If Request.QueryString.Item("pid") IsNot Nothing Then
            messageBox.Visible = True
            ' The editor is saved only for the page named in the query string; without "pid" this
            ' handler does nothing.
            m_page.ID = CInt(Request.QueryString.Item("pid"))
            m_page.PageHtml = StaticPagesEditor.Text

            If m_page.SavePageHtml(m_usrData.userDatabase) Then
                messageBox.Mode = Controls_MessageBox.MessageMode.Message
                messageBox.Text = Resources.Dictionary.strAlertPageSubmitSuccessfully
            Else
                messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                messageBox.Text = Resources.Dictionary.strAlertUserProfileUpdateFailed
            End If

        End If
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnClear.Click

        StaticPagesEditor.Text = String.Empty
    End Sub

    Protected Sub btnMenuItemCreate_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnMenuItemCreate.Click

        Dim result As Integer = 0
        ' If the text is not a number, TryParse leaves result at 0, so the new entry gets position
        ' 0.
        Integer.TryParse(tbMenuItemCreatePosition.Text, result)

        'create page
        m_page.MenuText = tbMenuItemCreate.Text
        ' The new page starts with a single non-breaking space as its content rather than an empty
        ' body.
        m_page.PageHtml = "&nbsp;"
        m_page.Position = result
        m_page.SubmitNewPage(m_usrData.userDatabase)
        ' The redirect drops the query string, so the page reloads with no page selected. Passing
        ' False lets the current request finish its lifecycle.
        Response.Redirect("~/Store/Admin/Pages.aspx", False)

    End Sub

    Protected Sub btnMenuItemEdit_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnMenuItemEdit.Click

        If Request.QueryString.Item("mid") IsNot Nothing Then
            m_page.ID = CInt(Request.QueryString.Item("mid"))
            m_page.MenuText = tbMenuItemEdit.Text
            ' The edit boxes were filled from the entry named by "mid" during PreRender. The
            ' redirect keeps that same "mid" so the saved values are reloaded into them.
            m_page.Position = CInt(tbMenuItemEditPosition.Text)
            m_page.SavePageLink(m_usrData.userDatabase)
            Response.Redirect("~/Store/Admin/Pages.aspx?mid=" & Request.QueryString.Item("mid"), False)
        End If
    End Sub

    Protected Sub btnMenuItemDelete_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnMenuItemDelete.Click

        If Request.QueryString.Item("mid") IsNot Nothing Then
            m_page.ID = CInt(Request.QueryString.Item("mid"))
            ' After the delete, the redirect drops "mid" and "pid", because the entry they named
            ' no longer exists.
            m_page.DeletePage(m_usrData.userDatabase)
            Response.Redirect("~/Store/Admin/Pages.aspx", False)
        End If
    End Sub

    Protected Sub btnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnUpload.Click

        ' The resource manager looks up the alert text by key; both rejection branches below show
        ' the same message.
        Dim rm As ResourceManager = _
            New ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)
        Dim imageMimeTypes As ArrayList = WebCommon.GetImageMimeTypes()
        Dim webImageExtensions As Collection = WebCommon.ImageExtensions

        If flupd.HasFile Then
            ' GetFileName keeps only the last part of whatever path the browser sent with the
            ' file.
            Dim uploadName As String = Path.GetFileName(flupd.FileName)

            'check the type of the file
            If flupd.PostedFile.ContentLength <= _
               CInt(ConfigurationManager.AppSettings("maxImageSize")) And _
               imageMimeTypes.Contains(flupd.PostedFile.ContentType) And _
               uploadName.Length > 0 AndAlso _
               webImageExtensions.Contains(GetFileExtension(uploadName)) Then
                Try
                    flupd.SaveAs(Server.MapPath("~/") & "Store/images/" & PAGE_IMAGES_DIR & "/" & _
                                 uploadName)
                Catch ex As Exception
                    ' On a save failure the error is logged and its message is passed through the
                    ' session to the admin error page. That redirect ends the response, so the
                    ' tree is not reloaded.
                    ErrorReport.LogErrorEx(ex, Page.Request.PhysicalPath)
                    Session("ErrorStoreAdmin") = ex.Message
                    Server.ClearError()
                    Response.Redirect("~/Store/Admin/Error.aspx")
                End Try

                ' Reloading the tree makes the new file appear straight away.
                LoadTreeImages()
            Else
                lblAlert.Text = rm.GetString("strAlertStoreImageFile")
                lblAlert.Visible = True
            End If
        Else
            lblAlert.Text = rm.GetString("strAlertStoreImageFile")
            lblAlert.Visible = True
        End If
    End Sub

    Protected Sub btnDelImages_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnDelImages.Click

        Dim targetFolder As String = Server.MapPath("../images/pageImages")

        ' The Checked states come from the posted-back tree, so only the images ticked before the
        ' click are removed.
        For Each node As TreeNode In treeImages.Nodes
            If node.Checked Then
                Dim picture As String = targetFolder & "/" & node.Text
                System.IO.File.Delete(picture)
            End If
        Next

        ' The tree is rebuilt from disk after deletion, and this also re-evaluates whether the
        ' delete button is enabled.
        LoadTreeImages()
    End Sub

#End Region 'Buttons

#Region " Page"

    ''' <summary>
    ''' Runs after the click handlers. The editor buttons are toggled on every request, but the
    ''' data-bound controls are built only on the first load.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.PreRender

        Dim pageId As Integer = -1

        If Request.QueryString.Item("pid") Is Nothing Then
            btnSubmit.Enabled = False
            btnClear.Enabled = False
        Else
            btnSubmit.Enabled = True
            btnClear.Enabled = True
        End If

        If Not IsPostBack Then

            If Request.QueryString.Item("pid") IsNot Nothing Then

                ' A non-numeric "pid" makes TryParse set pageId to 0. Without "pid", pageId stays
                ' -1, so no menu item is marked selected below.
                Integer.TryParse(Request.QueryString.Item("pid"), pageId)
                m_page = New DomainModel.ECommercePage(m_usrData.userDatabase, CStr(pageId))
                StaticPagesEditor.Text = m_page.PageHtml
            End If

            StaticPagesEditor.ColorScheme = Winthusiasm.HtmlEditor.HtmlEditor.ColorSchemeType.Ivory

            StaticPagesEditor.ConvertDeprecatedSyntax = True

            For Each sitePage As DomainModel.ECommercePage In ECommercePage.PagesRepository(m_usrData.userDatabase, True)

                Dim item As New MenuItem(sitePage.MenuText, "", "", "Pages.aspx?pid=" & sitePage.ID)

                ' This marks the menu item for the page currently in the editor, for example the
                ' item whose ID equals "pid=5".
                If (sitePage.ID = pageId) Then
                    item.Selected = True
                End If

                menuStaticPages.Items.Add(item)

                Dim itemAdmin As New TreeNode
                ' For an entry "About" at position 2, the text reads "About (" plus the position
                ' label plus "2)".
                itemAdmin.Text = sitePage.MenuText & " (" & Resources.Dictionary.strPosition & sitePage.Position & ")"
                ' The link carries the same ID as both "mid" and "pid", so choosing it opens the
                ' page in the editor and fills the menu edit boxes together.
                itemAdmin.NavigateUrl = "~/Store/Admin/Pages.aspx?mid=" & sitePage.ID & "&pid=" & sitePage.ID
                TreeView1.Nodes.Add(itemAdmin)
            Next

            If Request.QueryString.Item("mid") IsNot Nothing Then
                ' The CInt then CStr round trip turns the raw query value into a normalized number
                ' string, so "07" becomes "7".
                Dim pg As DomainModel.ECommercePage = _
                    New DomainModel.ECommercePage(m_usrData.userDatabase, _
                                                  CStr(CInt(Request.QueryString.Item("mid"))))

                tbMenuItemEdit.Text = pg.MenuText
                tbMenuItemEditPosition.Text = CStr(pg.Position)
            End If

            LoadTreeImages()
        End If

        ' With no static pages in the menu, the whole edit area is hidden.
        If menuStaticPages.Items.Count = 0 Then
            editArea.Visible = False
        End If

        ' The localized captions are reassigned on every request, postbacks included.
        lblEditContent.Text = Resources.Dictionary.strEditPageContent
        btnMenuItemEdit.Text = Resources.Dictionary.strEdit
        btnMenuItemDelete.Text = Resources.Dictionary.Delete
        lblItemEdit.Text = Resources.Dictionary.strEdit & ":"
        lblItemCreate.Text = Resources.Dictionary.strNewEntry
        lblEditItem.Text = Resources.Dictionary.strMenuEdit
        lblEditItem2.Text = Resources.Dictionary.strMenuEdit
        btnMenuItemCreate.Text = Resources.Dictionary.strCreate
        cfmDelete.ConfirmText = Resources.Dictionary.strConfirm
        lblPositionCreate.Text = Resources.Dictionary.strPosition
        lblPositionEdit.Text = Resources.Dictionary.strPosition
        btnSubmit.Text = Resources.Dictionary.strPost
        btnClear.Text = Resources.Dictionary.Clear
        lblUpload.Text = Resources.Dictionary.strUploadFile
        btnUpload.Text = Resources.Dictionary.strUpload
    End Sub

#End Region 'Page

#End Region 'Control Events

#End Region 'User Events

#End Region 'Events

#End Region 'Methods

End Class
