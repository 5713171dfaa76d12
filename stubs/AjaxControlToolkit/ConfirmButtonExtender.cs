// Stand-in for AjaxControlToolkit.ConfirmButtonExtender: the target button asks the browser's
// confirm() before it posts back.
using System.Web;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class ConfirmButtonExtender : ExtenderControlBase
    {
        public string ConfirmText
        {
            get { return (string)ViewState["ConfirmText"] ?? string.Empty; }
            set { ViewState["ConfirmText"] = value; }
        }

        protected override void Extend(WebControl target)
        {
            string script = "if (!confirm('" + HttpUtility.JavaScriptStringEncode(ConfirmText) + "')) return false;";
            if (target is Button) ((Button)target).OnClientClick = script + ((Button)target).OnClientClick;
            else if (target is LinkButton) ((LinkButton)target).OnClientClick = script + ((LinkButton)target).OnClientClick;
            else if (target is ImageButton) ((ImageButton)target).OnClientClick = script + ((ImageButton)target).OnClientClick;
            else target.Attributes["onclick"] = script;
        }
    }
}
