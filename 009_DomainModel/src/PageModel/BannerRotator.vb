Imports System.IO

Namespace PageModel

    ''' <summary>
    ''' The store's AdRotator: Mono's AdRotator binds no data source, so the banner rows it is bound
    ''' to are written into its advertisement file, which it reads and rotates.
    ''' </summary>
    Public Class BannerRotator
        Inherits AdRotator

        Protected Overrides Sub PerformSelect()
            Dim banners As DataView = TryCast(DataSource, DataView)
            If banners Is Nothing Then Return
            Dim ads As New StringWriter()
            banners.ToTable("Ad").WriteXml(ads)
            AdvertisementFile = New Banners().BannersPath & ClientID & ".xml"
            Dim file As String = Page.MapPath(AdvertisementFile)
            SyncLock GetType(BannerRotator)
                If Not IO.File.Exists(file) OrElse IO.File.ReadAllText(file) <> ads.ToString() Then IO.File.WriteAllText(file, ads.ToString())
            End SyncLock
        End Sub

        ''' <summary>The rotator reads its file here, while no other request writes it.</summary>
        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            SyncLock GetType(BannerRotator)
                MyBase.OnPreRender(e)
            End SyncLock
        End Sub

    End Class

End Namespace
