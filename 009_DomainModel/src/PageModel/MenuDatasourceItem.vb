Imports System.Web

Imports Navigation

Namespace PageModel
''' <summary>
''' A plain data holder for one menu entry behind the navigation interface. Each value is stored
''' exactly as assigned, with no checks.
''' </summary>
Public Class MenuDatasourceItem
    Implements IMenuDatasourceItem
    Public Property ItemID() As Integer Implements Navigation.IMenuDatasourceItem.ItemID
        Get
            Return _itemID
        End Get
        Set(ByVal value As Integer)
            _itemID = value
        End Set
    End Property
    Private _itemID As Integer
    ''' <summary>
    ''' ParentId is kept separately from ItemID, so an entry can refer to another entry's ItemID. No
    ''' check confirms that such an item exists.
    ''' </summary>
    Public Property ParentId() As Integer Implements Navigation.IMenuDatasourceItem.ParentId
        Get
            Return _parentID
        End Get
        Set(ByVal value As Integer)
            _parentID = value
        End Set
    End Property
    Private _parentID As Integer
    Public Property Text() As String Implements Navigation.IMenuDatasourceItem.Text
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property
    Public Property Url() As String Implements Navigation.IMenuDatasourceItem.Url
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
        End Set
    End Property
    Public Property Target() As String Implements Navigation.IMenuDatasourceItem.Target
        Get
            Return _target
        End Get
        Set(ByVal value As String)
            _target = value
        End Set
    End Property
    Public Property ItemImagePath() As String Implements Navigation.IMenuDatasourceItem.ItemImagePath
        Get
            Return _itemImagePath
        End Get
        Set(ByVal value As String)
            _itemImagePath = value
        End Set
    End Property

    ''' <summary>
    ''' Text and Url have no initializer and stay Nothing until set, so readers must handle Nothing
    ''' for these two.
    ''' </summary>
    Private _text, _url As String
    ''' <summary>
    ''' Target and ItemImagePath start as empty strings, so reading them before assignment never
    ''' yields Nothing.
    ''' </summary>
    Private _target As String = ""
    Private _itemImagePath As String = ""

End Class
End Namespace
