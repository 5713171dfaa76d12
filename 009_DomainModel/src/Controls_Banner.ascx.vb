' Binds banners from the given database either to one large rotator or to a repeater of standard
' rotators, chosen by Mode. In standard mode, each repeater item, as it binds, looks up the
' banners for the next position in a counter that starts at 1 and lives on this instance, and
' hides itself if that position has none. Mode must be set before LoadBanners is called.
Imports DomainModel
Imports PageModel.Enumerations

Partial Public Class Controls_Banner
    Inherits System.Web.UI.UserControl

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
        Dim banners As New PageModel.Banners(db)

        Dim bannersView As DataView
        Select Case _bannerMode
            Case BannerMode.Large
                bannersView = banners.GetLargeBanners
                ' Count is converted to Boolean, so an empty view gives False and the panel keeps
                ' its default visibility.
                If bannersView.Count Then
                    LargeBannerPanel.Visible = True
                    LargeBannerRotator.DataSource = bannersView
                    LargeBannerRotator.DataBind()
                End If
            Case Else
                bannersView = banners.GetStandardBanners
                If bannersView.Count Then
                    StandartBannerPanel.Visible = True
                    StandartBannerPanel.DataSource = bannersView
                    StandartBannerPanel.DataBind()
                End If
        End Select
    End Sub

    Protected Sub StandartBannerPanel_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles StandartBannerPanel.ItemDataBound
        Dim banners As New PageModel.Banners

        Dim positionBanners As DataView = banners(Me._currentBannerPosition)

        If positionBanners.Count > 0 Then
            Dim rotator As System.Web.UI.WebControls.AdRotator = CType(e.Item.FindControl("StandartBannerRotator"), System.Web.UI.WebControls.AdRotator)
            rotator.DataSource = positionBanners
            rotator.DataBind()
        Else
            e.Item.Visible = False
        End If

        ' Advanced even for hidden items, so item n looks up position n.
        Me._currentBannerPosition += 1
    End Sub
End Class
