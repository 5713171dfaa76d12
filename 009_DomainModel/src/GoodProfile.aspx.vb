Imports System.IO
Imports System.Text
Imports Tools

Partial Public Class Store_GoodProfile
    Inherits PageProductsNomenclature

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim idGoods As Long
        ' Without an ID in the query string, idGoods stays 0, so both Find and GalleryLoad run
        ' with 0.
        If Request.QueryString("ID") IsNot Nothing Then
            idGoods = CLng(Request.QueryString("ID"))
        End If
        m_dvGoods.Find(idGoods)
        lblCode.Text = m_dvGoods.Good.Code
        lblName.Text = m_dvGoods.Good.Name
        lblDescription.Text = m_dvGoods.Good.Description
        lblMeasure.Text = m_dvGoods.Good.Measure1
        lblPrice.Text = Format(m_dvGoods.Good.PriceOut, WebCommon.StringFormatPrice) + " " + m_currency
        GalleryLoad(idGoods)
    End Sub

    Private Sub GalleryLoad(ByVal itemID As Long)
        Dim strGallery As New StringBuilder()
        Dim columnCount As Int32 = 2
        Dim webCommons As New WebCommon()
        Dim imageTransform As New ImageTransform()
        ' Each item has its own image folder named after its ID, e.g. item 42 uses <site
        ' root>/Store/images/42. No folder means no gallery.
        Dim dirImagesPath As String = Server.MapPath("~") + "/Store/images/" + itemID.ToString
        If Directory.Exists(dirImagesPath) Then
            ' All thumbnails go into a single table row.
            strGallery.Append("<table><tr>")

            ' Lists the files of the item's image directory
            Dim dirImages As New DirectoryInfo(dirImagesPath)
            Dim filesImage() As FileInfo
            filesImage = dirImages.GetFiles()

            ' Puts each picture of the directory into the gallery
            For Each fileImg As FileInfo In filesImage
                ' So the gallery does not contain other elements than a photo
                If WebCommon.ImageExtensions.Contains(fileImg.Extension) Then
                    ' Image.FromFile keeps the file locked until disposed, so the Using block
                    ' releases it after each cell.
                    Using imgThumb As System.Drawing.Image = System.Drawing.Image.FromFile(Server.MapPath("~/Store/images/" + itemID.ToString + "/" + fileImg.Name))
                        ' This relative URL resolves against the page's /Store/ folder, matching
                        ' the physical path read above.
                        Dim pathImg As String = "./images/" + itemID.ToString + "/" + fileImg.Name

                        'Generate thumbnails
                        Dim imgThumbnail As System.Drawing.Image = imageTransform.GetImageThumbnail(imgThumb)

                        'Recording cell in the table
                        strGallery.Append("<td><a rel=""prettyPhoto"" href='" & pathImg & "'>" & "<img width='" & imgThumbnail.Width & "' height='" & imgThumbnail.Height & "'" & " src='" & pathImg & "' alt='' class='thumbnailImage' /></a></td>")
                    End Using
                End If
            Next

            'End of the table
            strGallery.Append("</tr></table>")

            'Display the gallery
            pnlGallery.InnerHtml = strGallery.ToString()
        End If
    End Sub
End Class
