Option Strict On
Option Explicit On


Partial Public Class Controls_MessageBox

    '''<summary>
    '''icon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents icon As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''iconCell control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents iconCell As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''lblAlert control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAlert As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ControlWindow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ControlWindow As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''ControlWindowBorder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ControlWindowBorder As Global.System.Web.UI.HtmlControls.HtmlTable
End Class
