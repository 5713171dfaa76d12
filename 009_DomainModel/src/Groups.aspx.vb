' Lets an administrator hide product groups and show them again. Each request builds a groups
' object over the user's database in Page_Load, and the event handlers, which run after Load, rely
' on it. On first load the menu is bound to the groups and the list box to the hidden groups.
' Picking a menu node hides that group, except the configured default group, which raises an alert
' instead. The Show button reverses this for the list selection. After either change the node is
' deselected, the products data view cache is cleared, and the hidden list is rebound.
Imports Resources.Dictionary

Partial Public Class Store_Admin_Groups
    Inherits PageBase
    ''' <summary>
    ''' Rebuilt on every request in Page_Load, so it is never null when a handler runs.
    ''' </summary>
    Private groups As DomainModel.ECommerceGoodGroups

    Private Sub HiddenGroupsListInit()
        lbHiddenGroups.DataSource = groups.HiddenGoodsGroups
        lbHiddenGroups.DataTextField = "Name"
        lbHiddenGroups.DataValueField = "ID"
        lbHiddenGroups.DataBind()

        ' The list sits in an update panel, so it must be refreshed explicitly to re-render on a
        ' partial postback.
        groupsUpdatePanel.Update()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        groups = New DomainModel.ECommerceGoodGroups(m_usrData.userDatabase)

        ' Reset on each request, so an alert appears only on the request that raised it.
        lblAlert.Visible = False
        If Not IsPostBack Then
            menuGroups.dataSource = groups.GoodsGroups.DefaultView
            menuGroups.dataTextField = "Name"
            menuGroups.dataValueField = "ID"
            menuGroups.DataBind()

            HiddenGroupsListInit()
        End If
    End Sub

    Protected Sub tvGroups_SelectedNodeChanged() Handles menuGroups.SelectedNodeChanged
        ' Unselecting the node below raises this event again, with no node selected.
        If menuGroups.SelectedNode Is Nothing Then Exit Sub
        Dim config As Configurations.ECommerceConfiguration = m_configuration

        ' The node value is the group ID from dataValueField, compared with the configured
        ' default.
        If menuGroups.SelectedNode.Value = config.DefaultGroupID Then
            lblAlert.Visible = True
            lblAlert.Text = strAlertDefaultGroup
        Else
            groups.HideGroup(m_usrData.userDatabase, menuGroups.SelectedNode.Value)

            If Not menuGroups.SelectedNode Is Nothing Then
                menuGroups.SelectedNode.Selected = False
            End If
            Dim productsView As New DomainModel.ProductsDataView
            ' Changed visibility invalidates any cached product view data.
            productsView.ClearProductsDataViewCache()

            Me.HiddenGroupsListInit()
        End If
    End Sub

    Protected Sub btnShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShow.Click
        groups.ShowGroup(m_usrData.userDatabase, lbHiddenGroups.SelectedValue)

        If Not menuGroups.SelectedNode Is Nothing Then
            menuGroups.SelectedNode.Selected = False
        End If
        Dim productsView As New DomainModel.ProductsDataView
        productsView.ClearProductsDataViewCache()

        Me.HiddenGroupsListInit()
    End Sub
End Class
