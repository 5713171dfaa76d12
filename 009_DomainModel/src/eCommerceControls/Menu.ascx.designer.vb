Option Strict On
Option Explicit On


Namespace eCommerceControls
Partial Public Class Controls_Menu

    '''<summary>
    '''treeMenu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeMenu As Global.System.Web.UI.WebControls.TreeView

    '''<summary>
    '''dynamicMenu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dynamicMenu As Global.System.Web.UI.WebControls.Menu
End Class
End Namespace
