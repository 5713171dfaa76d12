' Guards an admin area and builds its top menu on each page that uses this master. On init it
' sends requests with no session user to the login page and limits users whose session level
' equals the basic user level to a fixed list of pages. On the first request (not postbacks) it
' builds a list of PageModel.MenuDatasourceItem entries, using texts from the Resources.Dictionary
' resources, chosen by that level. It binds the list to a horizontal DynamicMenu and writes the
' rendered markup into panelHorizontalMenu. The session values "userID" and "UserLevel" are the
' state it depends on.
Imports Database
Imports Common
Imports System.IO
Imports Resources
imports Navigation
Imports System.Collections.Generic
Imports PageModel

Partial Class Store_Admin_MasterPage
    Inherits System.Web.UI.MasterPage

    ''' <summary>
    ''' CType throws if Context.Profile is not a DefaultProfile instead of returning Nothing.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Access checks run before any menu work, so a redirected request never builds a menu.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim UserData As New UserData
        Dim AllowedPagesList As New ArrayList
        Dim menuItems As List(Of IMenuDatasourceItem) = New List(Of IMenuDatasourceItem)
        Dim horizontalMenu As New Navigation.DynamicMenu
        ' Entries must be lowercase because the current page name is lowercased before the lookup.
        ' For example, /admin/Help.aspx becomes "help.aspx" and matches, but an entry added as
        ' "Help.aspx" would never match.
        AllowedPagesList.Add("reports.aspx")
        AllowedPagesList.Add("help.aspx")
        AllowedPagesList.Add("about.aspx")
        AllowedPagesList.Add("logout.aspx")

        Dim RM As New System.Resources.ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)

        Dim item As PageModel.MenuDatasourceItem

        ' Redirect with True ends the request here, so the later checks and the menu code never
        ' run for a missing user.
        If Session("userID") Is Nothing Then
            Response.Redirect("Login.aspx",True)
        End If
        ' CInt turns a missing "UserLevel" into 0, so a session without a level is compared as 0.
        If CInt(Session("UserLevel")) = Telbebex.Common.CommonModule.UserLevel.User Then
            ' Only the file name is compared, so a listed page name in any folder passes the
            ' check.
            Dim currentPage As String = System.IO.Path.GetFileName(System.Web.HttpContext.Current.Request.FilePath)
            currentPage = currentPage.ToLower

            If Not AllowedPagesList.Contains(currentPage) Then
                ' A restricted user who reaches any unlisted page is logged out rather than shown
                ' an error.
                Response.Redirect("Logout.aspx",True)
            End If
        End If
        If Not IsPostBack Then
            item = New PageModel.MenuDatasourceItem()
            item.Target = "_blank"
            item.Text = RM.GetString("strPreview")
            ' The preview entry opens the site's Default.aspx one folder up in a new window, for
            ' every user level.
            item.Url = "../Default.aspx?admin_preview=1"
            menuItems.Add(item)
            ' These four entries mirror AllowedPagesList. A page added here but not there would
            ' send a restricted user to Logout.aspx.
            If CInt(Session("UserLevel")) = Telbebex.Common.CommonModule.UserLevel.User Then
                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuInformation")
                item.Url = "Reports.aspx"
                menuItems.Add(item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuHelp")
                item.Url = "Help.aspx"
                menuItems.Add(item)


                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("Version")
                item.Url = "About.aspx"
                menuItems.Add(item)


                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("Exit")
                item.Url = "Logout.aspx"
                menuItems.Add(item)
            else
                ' Every level other than the basic user level gets the full administration menu.
                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuGalleries")
                item.Url = "Default.aspx"
                menuItems.Add(item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuPages")
                item.Url = "Pages.aspx"
                menuItems.Add(item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuInformation")
                item.Url = "Reports.aspx"
                menuItems.Add(item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuSettings")
                item.Url = "Config.aspx"
                menuItems.Add(item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuBanners")
                item.Url = "Banners.aspx"
                menuItems.Add(item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("strLogo")
                item.Url = "Logo.aspx"
                menuItems.Add(item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("strGroups")
                item.Url = "Groups.aspx"
                menuItems.Add(Item)

                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuLicence")
                item.Url = "Licence.aspx"
                menuItems.Add(item)


                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("mnuHelp")
                item.Url = "Help.aspx"
                menuItems.Add(item)


                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("Version")
                item.Url = "About.aspx"
                menuItems.Add(item)


                item = New PageModel.MenuDatasourceItem()
                item.Text = RM.GetString("Exit")
                item.Url = "Logout.aspx"
                menuItems.Add(item)

            end If
            ' Render returns markup as a string, which becomes the panel's Text.
            horizontalMenu.OrientationMode = OrientationMode.Horizontal
            horizontalMenu.DataSource = menuItems
            horizontalMenu.DataBind()
            panelHorizontalMenu.Text = horizontalMenu.Render()
        end If
       
    End Sub
End Class
