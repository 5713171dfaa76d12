' Lists products in a grid under a search filter kept in session, and lets an admin upload,
' preview, delete and reorder the picture files in the selected product's folder. Selecting a grid
' row stores the product id in session, and every later upload, reorder or delete reads that id
' and then rebuilds the preview list through LoadImages. LoadImages sets m_imagesCount.
' GetAllPositions reads it to fill each position list, so it depends on LoadImages having counted
' the files earlier in the same request. Reordering renames files so that their first four
' characters hold the chosen position.
Imports System.IO
Imports System.Web.UI.WebControls

''' <summary>
''' Admin page for a product's picture files, kept under Store/images/&lt;good id&gt;. The session
''' keys SearchFilter, goodID, goodName and goodCode carry the search and the selected product
''' between postbacks.
''' </summary>
Public Class Store_Admin_Galleries
    Inherits PageProductsNomenclature
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Next default position for GetAllPositions. It starts at 1 on every request and each call
    ''' advances it by one, so successive lists preselect 1, 2, 3 and so on.
    ''' </summary>
    Private m_currentImageIndexPosition As Integer = 1
    ''' <summary>
    ''' Count of image files found by the last LoadImages call in this request. It sets the length
    ''' of each position list and whether reordering is offered.
    ''' </summary>
    Protected m_imagesCount As Integer

#Region " Helper functions "
    '--------------------------------------------------------------------------------------------------
    Private Sub BuildGoodsGrid()
        ' Columns are added only when the grid has none, so repeated BindGrid calls never
        ' duplicate them.
        If gvGoods.Columns.Count > 0 Then
            Exit Sub
        End If

        '1.Command Field
        Dim CmdUploadImage As New CommandField
        ' The select button raises SelectedIndexChanged, which opens that product's gallery.
        CmdUploadImage.ShowSelectButton = True
        CmdUploadImage.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        CmdUploadImage.SelectText = Resources.Dictionary.strGallery
        gvGoods.Columns.Add(CmdUploadImage)

        '2.Code Field
        Dim CodeField As New BoundField
        ' The column order matters: the select button is cell 0, Code is cell 1 and Name is cell
        ' 2, which gvGoods_SelectedIndexChanged reads by index.
        CodeField.HeaderText = Resources.Dictionary.Code
        CodeField.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        CodeField.DataField = "Code"
        gvGoods.Columns.Add(CodeField)

        '3. Good Name
        Dim NameField As New BoundField
        NameField.HeaderText = Resources.Dictionary.Good
        NameField.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        NameField.DataField = "Name"
        gvGoods.Columns.Add(NameField)
        '4. Good description
        Dim DescriptionField As New BoundField
        DescriptionField.HeaderText = Resources.Dictionary.Description
        DescriptionField.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        DescriptionField.DataField = "Description"
        gvGoods.Columns.Add(DescriptionField)

    End Sub

    ''' <summary>
    ''' A missing or empty strSearch leaves whatever filter m_dvGoods already holds; it does not
    ''' clear it.
    ''' </summary>
    Private Sub BindGrid(Optional ByVal strSearch As String = Nothing)
        If Not String.IsNullOrEmpty(strSearch) Then
            m_dvGoods.SearchFilter = strSearch
        End If
        BuildGoodsGrid()
        m_dvGoods.ApplyFilters()
        gvGoods.DataSource = m_dvGoods
        gvGoods.DataBind()
    End Sub

    ''' <summary>
    ''' Builds a table with one row per image file in the product's folder and binds it to
    ''' dlPreview. A missing folder binds an empty table.
    ''' </summary>
    Private Sub LoadImages(ByVal GoodID As Long)
        Dim strGoodImagesDir As String = Server.MapPath("~") + "/Store/images/" & GoodID
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("ID", GetType(Long)))
        dt.Columns.Add(New DataColumn("ImageFilePath", GetType(String)))
        'added image dimensions so that they can be preserved on insert after code
        dt.Columns.Add(New DataColumn("ImageWidth", GetType(Integer)))
        dt.Columns.Add(New DataColumn("ImageHeight", GetType(Integer)))
        If Not Directory.Exists(strGoodImagesDir) Then
            dlPreview.DataSource = dt
            dlPreview.DataBind()
            Exit Sub
        End If

        Dim diGoodImagesDir = New DirectoryInfo(strGoodImagesDir)
        m_imagesCount = 0

        For Each fiImage As FileInfo In diGoodImagesDir.GetFiles
            Dim FileExtension As String = fiImage.Extension

            ' Files whose extension is not in WebCommon.ImageExtensions are skipped and not
            ' counted.
            If Not WebCommon.ImageExtensions.Contains(FileExtension) Then
                Continue For
            End If

            ' The image is loaded only to read its size. It stays open until Dispose below, after
            ' its row is added.
            Dim imgFile As System.Drawing.Image = System.Drawing.Image.FromFile(strGoodImagesDir & "/" & fiImage.Name)
            Dim imageWidth As Integer
            Dim imageHeight As Integer
            GetImageSmallSize(imgFile, imageWidth, imageHeight)

            Dim dr As DataRow = dt.NewRow
            dr("ID") = GoodID
            ' The path is stored relative with "../"; btnReorder_Click maps it back by replacing
            ' "../" with "~/".
            dr("ImageFilePath") = "../images/" & GoodID & "/" & fiImage.Name
            dr("ImageWidth") = imageWidth
            dr("ImageHeight") = imageHeight
            dt.Rows.Add(dr)
            m_imagesCount += 1
            imgFile.Dispose()
            imgFile = Nothing
        Next

        ' Reordering is offered only when there are at least two images.
        If m_imagesCount > 1 Then
            btnReorder.Visible = True
        Else
            btnReorder.Visible = False
        End If

        dlPreview.DataSource = dt
        dlPreview.DataBind()
    End Sub

    ''' <summary>
    ''' Gives a preview size with the longer side at 100 px. Images within 100 x 100 keep their
    ''' size. The divisor is the larger side over 100 rounded down, so the aspect ratio is only
    ''' approximate: 450 x 300 gives factor 4 and 100 x 75, and 120 x 300 gives factor 3 and 40 x
    ''' 100. Squares larger than 100 become 100 x 100.
    ''' </summary>
    Public Shared Sub GetImageSmallSize(ByVal imgFile As System.Drawing.Image, ByRef width As Integer, ByRef height As Integer)
        If imgFile.Width <= 100 And imgFile.Height <= 100 Then
            width = imgFile.Width
            height = imgFile.Height
        Else
            Dim factor As Integer
            If imgFile.Width > imgFile.Height Then
                width = 100
                factor = Math.Floor(imgFile.Width / 100)
                If factor = 0 Then factor = 1
                height = Math.Floor(imgFile.Height / factor)
            ElseIf imgFile.Width = imgFile.Height Then
                width = 100
                height = 100
            Else
                height = 100
                factor = Math.Floor(imgFile.Height / 100)
                If factor = 0 Then
                    factor = 1
                End If
                width = Math.Floor(imgFile.Width / factor)
            End If
        End If
    End Sub
#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Binding happens only on the first request; on postbacks each event handler rebinds what
        ' it needs.
        If IsPostBack Then Exit Sub

        BindGrid(Session("SearchFilter"))

        ' maxImageSize is in bytes, the same value compared with ContentLength on upload. It is
        ' shown in KB rounded up, so 500000 displays as 489.
        Dim maxSize As Double = CDbl(Configuration.ConfigurationManager.AppSettings("maxImageSize").ToString) / 1024
        lblRestrictions.Text = String.Format(Resources.Dictionary.strAboutStoreImages, Math.Ceiling(maxSize))
    End Sub

    Protected Sub gvGoods_PageIndexChanging(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvGoods.PageIndexChanging
        ' Clearing the selection after paging stops the old row index from pointing at a different
        ' product on the new page.
        gvGoods.PageIndex = e.NewPageIndex
        BindGrid(Session("SearchFilter"))
        gvGoods.SelectedIndex = -1
    End Sub

    Protected Sub gvGoods_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvGoods.SelectedIndexChanged
        dlPreview.Visible = True
        uploadRow.Visible = True
        ' SelectedValue is the product id, which is also the name of its image folder.
        LoadImages(gvGoods.SelectedValue)
        Session("goodID") = gvGoods.SelectedValue
        ' Cells(2) and Cells(1) follow the column order set in BuildGoodsGrid.
        Session("goodName") = gvGoods.SelectedRow.Cells(2).Text
        Session("goodCode") = gvGoods.SelectedRow.Cells(1).Text
    End Sub

    ''' <summary>
    ''' Saves the posted file under a new random name in the product's folder. Whether or not a file
    ''' was posted, it then rebinds the grid and reloads the previews.
    ''' </summary>
    Protected Sub btnUploadImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUploadImage.Click
        If imageUpload.HasFile Then
            'check the Post file for size and type and name it unique          
            Dim startVal As Integer = 1
            Dim mimeTypes As ArrayList = WebCommon.GetImageMimeTypes()

            ' Both the size limit and the client-reported content type must pass, and "And"
            ' evaluates both checks.
            If imageUpload.PostedFile.ContentLength <= CInt(Configuration.ConfigurationManager.AppSettings("maxImageSize")) _
                And mimeTypes.Contains(imageUpload.PostedFile.ContentType) Then
                Try
                    Dim strGoodImagesDir As String = Server.MapPath("~/Store/images/" & Session("goodID") & "/")
                    If Not Directory.Exists(strGoodImagesDir) Then
                        Directory.CreateDirectory(strGoodImagesDir)
                    End If
                    ' Only the extension of the client's file name is kept; the name itself is
                    ' replaced.
                    Dim fileUpload As New FileInfo(imageUpload.PostedFile.FileName)
                    Dim rnd As New Random
                    Dim fileExtension As String = fileUpload.Extension
                    If Not WebCommon.ImageExtensions.Contains(fileExtension) Then
                        messageBox.Visible = True
                        messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                        messageBox.Text = Resources.Dictionary.strAlertStoreImageFile
                    Else
                        ' Gives a name like 4821_<ticks>.jpg. Its first four characters are the slot
                        ' that btnReorder_Click replaces with the position.
                        Dim filename As String = rnd.Next(1000, 9999) & "_" & DateTime.Now.Ticks.ToString() & fileExtension
                        imageUpload.PostedFile.SaveAs(strGoodImagesDir & "/" & filename)
                    End If
                Catch ex As Exception
                    ' Any failure while creating the folder or saving the file shows the
                    ' upload-failed alert instead of propagating.
                    messageBox.Visible = True
                    messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                    messageBox.Text = Resources.Dictionary.strUploadFailed
                End Try
            Else
                messageBox.Visible = True
                messageBox.Mode = Controls_MessageBox.MessageMode.Alert
                messageBox.Text = Resources.Dictionary.strAlertStoreImageFile
            End If
        End If

        BindGrid(Session("SearchFilter"))
        LoadImages(CInt(Session("goodID")))

    End Sub ' end btnUploadImage_Click

    ''' <summary>
    ''' Escapes the trimmed text with QualifySQL and stores a filter matching names that contain it
    ''' or an exact code. For example, "ab" becomes Name like '%ab%' OR Code = 'ab'. If escaping
    ''' throws, the search and filter are reset to empty.
    ''' </summary>
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim searchText As String = ""
        tbSearch.Text = tbSearch.Text.Trim
        Try
            searchText = Telbebex.Common.CommonModule.QualifySQL(tbSearch.Text)
            Session("SearchFilter") = String.Format("Name like '%{0}%' OR Code = '{1}'", searchText, searchText)
        Catch ex As Exception
            tbSearch.Text = ""
            m_dvGoods.SearchFilter = ""
            Session("SearchFilter") = ""
        End Try
        ' The gallery is hidden because the grid selection is cleared below.
        dlPreview.Visible = False
        uploadRow.Visible = False
        BindGrid(Session("SearchFilter"))
        gvGoods.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' For each preview item, renames its file so the first four characters hold the position
    ''' chosen in that item's list, then reloads the previews.
    ''' </summary>
    Protected Sub btnReorder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReorder.Click

        Dim goodId As String = Session("goodID")
        Dim strGoodImagesDir As String = Server.MapPath("~") + "/Store/images/" & goodId

        Dim dlItem As DataListItem
        Dim selPosInd As DropDownList
        Dim hidImagePath As HiddenField

        For Each dlItem In dlPreview.Items
            Try
                selPosInd = dlItem.FindControl("cmbPosition")
                hidImagePath = dlItem.FindControl("hidImageFilePath")

                ' The hidden field holds the item's ImageFilePath value, which is mapped back to a
                ' physical path.
                Dim strPath As String = Server.MapPath(hidImagePath.Value.Replace("../", "~/"))
                Dim fiImage As New FileInfo(strPath)
                ' Drops the first four characters of the name and prepends the chosen position in
                ' four digits, so the names sort by position. For example, 4821_x.jpg at position 2
                ' becomes 0002_x.jpg, and at position 10 0010_x.jpg.
                Dim imgName As String = fiImage.Name.Substring(4)

                imgName = CInt(selPosInd.SelectedValue).ToString("0000") & imgName

                ' The file is moved only when its name changes. Two items given the same position
                ' still get different names, because the rest of each name is kept.
                If Not fiImage.Name.Equals(imgName) Then
                    File.Move(strGoodImagesDir & "/" & fiImage.Name, strGoodImagesDir & "/" & imgName)
                End If
            Catch ex As Exception
                ' A failing item is logged and skipped, and the remaining items are still renamed.
                ErrorReport.LogErrorEx(ex, Request.PhysicalPath & ": btnReorder_Click")
            End Try
        Next
        LoadImages(goodId)
    End Sub


    ''' <summary>
    ''' CommandArgument carries the image path, which is resolved to a full physical path before the
    ''' folder check.
    ''' </summary>
    Protected Sub dlPreview_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlPreview.DeleteCommand
        Dim strImagePath As String = e.CommandArgument
        strImagePath = Path.GetFullPath(Server.MapPath(strImagePath))
        Dim strGoodImagesDir As String = Path.GetFullPath(Server.MapPath("~") + "/Store/images/" & Session("GoodID")).TrimEnd("/"c)
        Dim strImageDir As String = Path.GetDirectoryName(strImagePath)
        ' Deletes only when the file's folder is the selected product's folder, compared without
        ' case and without trailing slashes.
        If strImageDir IsNot Nothing AndAlso String.Equals(strImageDir.TrimEnd("/"c), strGoodImagesDir, StringComparison.OrdinalIgnoreCase) Then
            File.Delete(strImagePath)
        End If
        ' Reloads the previews whether or not anything was deleted.
        LoadImages(Session("GoodID"))
    End Sub

    ''' <summary>
    ''' Fills the DropDownList passed as sender with positions 1 to m_imagesCount and preselects the
    ''' next default position. With three images, successive calls each list 1 to 3 and preselect 1,
    ''' then 2, then 3.
    ''' </summary>
    Protected Sub GetAllPositions(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim listControl As DropDownList = sender
        For i As Integer = 1 To m_imagesCount
            listControl.Items.Add(New ListItem(i.ToString, i.ToString))
        Next
        listControl.SelectedValue = m_currentImageIndexPosition
        m_currentImageIndexPosition += 1
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' Set on every request, postbacks included.
        lblSearch.Text = Resources.Dictionary.strSearchInstructions
    End Sub

End Class
