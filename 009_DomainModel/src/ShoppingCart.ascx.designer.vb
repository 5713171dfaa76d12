Partial Public Class Controls_ShoppingCart

    '''<summary>
    '''gvCartItems control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gvCartItems As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''btnBuy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnBuy As Global.Controls_Button
End Class
