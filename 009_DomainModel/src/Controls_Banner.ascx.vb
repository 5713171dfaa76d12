Imports DomainModel
Imports PageModel.Enumerations

Partial Public Class Controls_Banner
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Starts at 1 and goes up by one for each repeater item, so item n is bound to banner position
    ''' n.
    ''' </summary>
    Dim _currentBannerPosition As Integer = 1
    Dim _bannerMode As BannerMode

    Public Property Mode() As BannerMode
        Get
            Return _bannerMode
        End Get
        Set(ByVal value As BannerMode)
            _bannerMode = value
        End Set
    End Property

    Public Sub LoadBanners(ByVal db As Telbebex.Data.Database)
        Dim bns As New PageModel.Banners(db)

        Dim cbpDV As DataView
        ' Any mode other than Large shows the standard banners.
        Select Case _bannerMode
            Case BannerMode.Large
                cbpDV = bns.GetLargeBanners
                ' A zero count leaves the panel's Visible setting as it was.
                If cbpDV.Count Then
                    LargeBannerPanel.Visible = True
                    LargeBannerRotator.DataSource = cbpDV
                    LargeBannerRotator.DataBind()
                End If
            Case Else
                cbpDV = bns.GetStandardBanners
                If cbpDV.Count Then
                    StandartBannerPanel.Visible = True
                    StandartBannerPanel.DataSource = cbpDV
                    StandartBannerPanel.DataBind()
                End If
        End Select
    End Sub

    Protected Sub StandartBannerPanel_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles StandartBannerPanel.ItemDataBound
        Dim pb As New PageModel.Banners

        Dim bnsDV As DataView = pb(Me._currentBannerPosition)

        If bnsDV.Count > 0 Then
            Dim AdRot As System.Web.UI.WebControls.AdRotator = CType(e.Item.FindControl("StandartBannerRotator"), System.Web.UI.WebControls.AdRotator)
            AdRot.DataSource = bnsDV
            AdRot.DataBind()
        Else
            ' A position with no banners hides its whole item, not just the rotator.
            e.Item.Visible = False
        End If

        Me._currentBannerPosition += 1
    End Sub
End Class
