// Stand-in for AjaxControlToolkit's extender base: an extender names its target by TargetControlID
// and, instead of a client script, sets plain HTML attributes on the target before it renders.
using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public abstract class ExtenderControlBase : Control
    {
        public string TargetControlID
        {
            get { return (string)ViewState["TargetControlID"] ?? string.Empty; }
            set { ViewState["TargetControlID"] = value; }
        }

        /// <summary>The target, searched in this control's naming container and then up the page.</summary>
        protected WebControl FindTarget()
        {
            if (string.IsNullOrEmpty(TargetControlID)) return null;
            for (Control container = NamingContainer; container != null; container = container.NamingContainer)
            {
                var target = container.FindControl(TargetControlID) as WebControl;
                if (target != null) return target;
            }
            return null;
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            WebControl target = FindTarget();
            if (target != null) Extend(target);
        }

        /// <summary>Adds this extender's attributes to its target.</summary>
        protected abstract void Extend(WebControl target);

        // An extender has no markup of its own.
        protected override void Render(HtmlTextWriter writer)
        {
        }
    }
}
