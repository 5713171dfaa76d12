' Shows a list of items either in the gvItems grid or in the gvGoodsList data list, picked by
' VisualizationMode when DataBind runs. The host page sets DataSource, the mode and any paging
' values, then calls DataBind. The matching list is bound and the other is hidden. For each bound
' row, the two data-bound handlers set a thumbnail from the first image file in the item's folder
' under ~/Store/images/<ID>, and a stock icon from the Qtty column. An add-to-cart click stores
' the row's item ID and typed quantity, then raises AddToTheCart; the grid's sorting and paging
' events are passed on to the host unchanged.
Imports Database
Imports WebCommon
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Web
Imports System.Web.Profile
Imports ASP
Imports System.Data
Imports System.IO
Imports dotWebControls

Partial Public Class Controls_ItemsList
    Inherits System.Web.UI.UserControl

    Protected _currency As String = ""

    ''' <summary>
    ''' Itemul pentru care operatia de tip Add to the cart a fost declansata
    ''' </summary>
    Private _itemID As Integer

    ''' <summary>
    ''' Holds the quantity parsed by AddToCart; it is 0 until the first click, and Double.TryParse
    ''' sets it back to 0 when the box text is not a number.
    ''' </summary>
    Private _itemQuantity As Double = 0.0

    ''' <summary>
    ''' ID-ul itemului pentru care operatia de tip Add to the cart a fost declansata
    ''' </summary>
    Public ReadOnly Property ItemID() As Integer
        Get
            Return _itemID
        End Get
    End Property

    Public ReadOnly Property ItemQuantity() As Double
        Get
            Return _itemQuantity
        End Get
    End Property

    ''' <summary>
    ''' Grid is the default, so a host that never sets the mode gets the grid.
    ''' </summary>
    Private _visualizationMode As VisualMode = VisualMode.Grid

    Protected _priceGroupColumn As String = ""

    Protected _addToCartButtonPic As String = ""

    ''' <summary>
    ''' A Byte, so only values from 0 to 255 can be stored.
    ''' </summary>
    Protected _repeatColumns As Byte = 3

    ''' <summary>
    ''' Lista imaginii pentru butonul Add to cart
    ''' </summary>
    Public Property AddToCartButtonPic() As String
        Get
            Return _addToCartButtonPic
        End Get
        Set(ByVal value As String)
            _addToCartButtonPic = value
        End Set
    End Property

    ''' <summary>
    ''' Numarul de coloane in care se repeta itemul
    ''' </summary>
    Public Property RepeatColumns() As Byte
        Get
            Return _repeatColumns
        End Get
        Set(ByVal value As Byte)
            _repeatColumns = value
        End Set
    End Property

    ''' <summary>
    ''' Trateaza actiunea de Add to the cart
    ''' </summary>
    Public Sub AddToCart(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        ' The sender must be an ImageButton; CType throws for any other control.
        Dim btn As ImageButton = CType(sender, ImageButton)

        Dim qttyBox As Global.System.Web.UI.WebControls.TextBox

        ' In Custom mode the quantity box is a sibling of the button. In every other mode the
        ' search goes two levels up, which reaches the grid row when the button sits directly in a
        ' cell. If tbQtty is not found there, qttyBox is Nothing.
        Select Case VisualizationMode
            Case VisualMode.Custom
                qttyBox = CType(btn.Parent.FindControl("tbQtty"), Global.System.Web.UI.WebControls.TextBox)
            Case Else
                qttyBox = CType(btn.Parent.Parent.FindControl("tbQtty"), Global.System.Web.UI.WebControls.TextBox)
        End Select

        ' CommandArgument must hold integer text, such as "42"; CInt throws on text that is not a
        ' number.
        Me._itemID = CInt(btn.CommandArgument)

        ' Parsing uses the current culture, so "2,5" and "2.5" can give different results
        ' depending on the request's culture.
        Double.TryParse(qttyBox.Text, Me._itemQuantity)

        ' Both fields are set before the event is raised, so handlers can read ItemID and
        ' ItemQuantity straight away.
        RaiseEvent AddToTheCart()
    End Sub

    Delegate Sub SortingEventHandler(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs)

    Delegate Sub PageIndexChangingEventHandler(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)

    Delegate Sub AddToTheCartEventHandler()

    Public Event Sorting As SortingEventHandler

    Public Event PageIndexChanging As PageIndexChangingEventHandler

    Public Event AddToTheCart As AddToTheCartEventHandler

    Public Property VisualizationMode() As VisualMode
        Get
            Return _visualizationMode
        End Get
        Set(ByVal value As VisualMode)
            _visualizationMode = value
        End Set
    End Property

    Private _dataSource As Object

    Public Property DataSource() As Object
        Get
            Return _dataSource
        End Get
        Set(ByVal value As Object)
            _dataSource = value
        End Set
    End Property

    Public Property PriceGroupColumn() As String
        Get
            Return _priceGroupColumn
        End Get
        Set(ByVal value As String)
            _priceGroupColumn = value
        End Set
    End Property

    Public Property Currency() As String
        Get
            Return _currency
        End Get
        Set(ByVal value As String)
            _currency = value
        End Set
    End Property

    ''' <summary>
    ''' PageSize and PageIndex read and write gvItems directly, so they only affect Grid mode.
    ''' </summary>
    Public Property PageSize() As Integer
        Get
            Return Me.gvItems.PageSize
        End Get
        Set(ByVal value As Integer)
            Me.gvItems.PageSize = value
        End Set
    End Property

    Public Property PageIndex() As Integer
        Get
            Return Me.gvItems.PageIndex
        End Get
        Set(ByVal value As Integer)
            Me.gvItems.PageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Custom is implicitly 2. No member has the value 0, so an uninitialised or cast value of 0
    ''' reaches Case Else in DataBind.
    ''' </summary>
    Enum VisualMode
        Grid = 1
        Custom
    End Enum

    ''' <summary>
    ''' Binds only the list for the current mode and hides the other. Changing VisualizationMode
    ''' later has no visible effect until DataBind is called again.
    ''' </summary>
    Public Overrides Sub DataBind()
        Select Case Me._visualizationMode
            Case VisualMode.Grid
                Me.gvItems.DataSource = Me._dataSource
                Me.gvItems.DataBind()

                Me.gvGoodsList.Visible = False

            Case VisualMode.Custom
                Me.gvGoodsList.DataSource = Me._dataSource
                Me.gvGoodsList.DataBind()

                Me.gvItems.Visible = False
            ' Values that match no named member, such as 0, are handled like Grid.
            Case Else
                Me.gvItems.DataSource = Me._dataSource
                Me.gvItems.DataBind()

                Me.gvGoodsList.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Casts the context profile to DefaultProfile; the cast throws if the configured profile is of
    ''' another type.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As DefaultProfile
        Get
            Return CType(MyBase.Context.Profile, DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As Global_asax
        Get
            Return CType(MyBase.Context.ApplicationInstance, Global_asax)
        End Get
    End Property

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The e-commerce settings are loaded from the current user's database on every load,
        ' postbacks included.
        Dim config As New Configurations.ECommerceConfiguration
        Dim user As New UserData

        config.Load(user.userDatabase)

        Dim columns As String = config.Columns

        Dim i As Integer

        Dim flag As Char

        Dim j As Integer = 0

        ' Each character of Columns maps to the grid column at the same index, because j tracks i.
        ' "0" hides that column and any other character leaves it as it is. For example, "101"
        ' hides only column 1. A string longer than the grid's column count makes Columns(j)
        ' throw.
        For i = 0 To columns.Length - 1

            flag = columns.Chars(i)

            If flag = "0" Then
                Me.gvItems.Columns(j).Visible = False
            End If

            j += 1

        Next
    End Sub

    ''' <summary>
    ''' CType on a header or footer row's DataItem, which is Nothing, gives Nothing without error,
    ''' because the row type is checked before the row is used.
    ''' </summary>
    Protected Sub gvGoods_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvItems.RowDataBound
        Dim url As String = ""
        Dim path As String = ""

        ' Retrieve current row
        Dim oCurrentRow As System.Data.DataRowView = CType(e.Row.DataItem, System.Data.DataRowView)

        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim img As HtmlImage = TryCast(e.Row.FindControl("imgThumbPreview"), HtmlImage)

            Dim imageLink As HtmlAnchor = TryCast(e.Row.FindControl("lnkImage"), HtmlAnchor)

            If img IsNot Nothing Then

                Dim imagesFolder As String = Me.Context.Server.MapPath("~/Store/images/" & oCurrentRow("ID").ToString())

                If Directory.Exists(imagesFolder) Then
                    Dim diImage As New DirectoryInfo(imagesFolder)

                    Dim files As FileInfo()
                    Dim file As FileInfo

                    files = diImage.GetFiles()

                    ' Picks the first file whose extension, with its leading dot such as ".jpg",
                    ' is in ImageExtensions. If none matches, path and url stay empty and are
                    ' still assigned below.
                    For Each file In files
                        If ImageExtensions.Contains(file.Extension) Then
                            path = imagesFolder & "\" & file.Name
                            url = "~/Store/images/" & oCurrentRow("ID").ToString() & "/" & file.Name & "?iframe=true"
                            Exit For
                        End If
                    Next

                    ' The physical file path is URL-encoded and passed to the thumbnail handler,
                    ' not a virtual URL.
                    img.Src = "~/ImageThumbHandler.ashx?image=" & Server.UrlEncode(path)

                    imageLink.HRef = url
                Else
                    ' Items without an image folder get no thumbnail at all.
                    img.Visible = False
                End If
            End If

            ' Qtty must convert to Double; a DBNull value makes CDbl throw.
            Dim qtty As Double = CDbl(oCurrentRow("Qtty"))

            Dim imgStatus As HtmlImage = TryCast(e.Row.FindControl("imgQttyIcon"), HtmlImage)
            Dim lblStatus As System.Web.UI.WebControls.Label = TryCast(e.Row.FindControl("lblQttyIconDescription"), System.Web.UI.WebControls.Label)
            If Not imgStatus Is Nothing Then
                ' Zero or negative stock shows the out-of-stock icon. lblQttyIconDescription is
                ' expected whenever the icon exists.
                If qtty > 0 Then
                    'in stoc:
                    imgStatus.Src = "~/App_Themes/" & Me.Page.Theme & "/qtty_icons/in_stock.png"
                    lblStatus.Text = Resources.Dictionary.strInStock
                Else
                    'fara stoc:
                    imgStatus.Src = "~/App_Themes/" & Me.Page.Theme & "/qtty_icons/out_of_stock.png"
                    lblStatus.Text = Resources.Dictionary.strOutOfStock
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same logic as the grid handler, but for the data list, and without setting an image link.
    ''' </summary>
    Protected Sub gvGoods_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles gvGoodsList.ItemDataBound
        Dim path As String = ""

        ' Retrieve current row
        Dim oCurrentRow As System.Data.DataRowView = CType(e.Item.DataItem, System.Data.DataRowView)

        ' Only ordinary and alternating items are handled; header, footer and separator items are
        ' skipped.
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim img As HtmlImage = TryCast(e.Item.FindControl("imgThumbPreview"), HtmlImage)

            If img IsNot Nothing Then
                Dim imagesFolder As String = Me.Context.Server.MapPath("~/Store/images/" & CInt(oCurrentRow("ID")).ToString())

                If Directory.Exists(imagesFolder) Then
                    Dim diImage As New DirectoryInfo(imagesFolder)

                    Dim files As FileInfo()
                    Dim file As FileInfo

                    files = diImage.GetFiles()

                    For Each file In files
                        If ImageExtensions.Contains(file.Extension) Then
                            path = imagesFolder & "\" & file.Name
                            Exit For
                        End If
                    Next

                    ' Set explicitly to true, so the thumbnail shows whenever the folder exists,
                    ' even if no image file matched.
                    img.Visible = True

                    img.Src = "~/ImageThumbHandler.ashx?image=" & Server.UrlEncode(path)
                Else
                    img.Visible = False
                End If
            End If

            Dim qtty As Double = CDbl(oCurrentRow("Qtty"))

            Dim imgStatus As HtmlImage = TryCast(e.Item.FindControl("imgQttyIcon"), HtmlImage)
            Dim lblStatus As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblQttyIconDescription"), System.Web.UI.WebControls.Label)
            If Not imgStatus Is Nothing Then
                If qtty > 0 Then
                    'in stoc:
                    imgStatus.Src = "~/App_Themes/" & Me.Page.Theme & "/qtty_icons/in_stock.png"
                    lblStatus.Text = Resources.Dictionary.strInStock
                Else
                    'fara stoc:
                    imgStatus.Src = "~/App_Themes/" & Me.Page.Theme & "/qtty_icons/out_of_stock.png"
                    lblStatus.Text = Resources.Dictionary.strOutOfStock
                End If
            End If
        End If
    End Sub

    Protected Sub gvItems_onSorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles gvItems.Sorting

    End Sub

    ''' <summary>
    ''' The grid is not re-sorted here; the host must sort its data, reset DataSource and call
    ''' DataBind.
    ''' </summary>
    Protected Sub gvGoods_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles gvItems.Sorting
        RaiseEvent Sorting(sender, e)

    End Sub

    ''' <summary>
    ''' PageIndex is not changed here; the host must set it from e.NewPageIndex and call DataBind
    ''' again.
    ''' </summary>
    Protected Sub gvGoods_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvItems.PageIndexChanging
        RaiseEvent PageIndexChanging(sender, e)
    End Sub

End Class
