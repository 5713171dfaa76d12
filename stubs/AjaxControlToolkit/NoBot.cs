// Stand-in for AjaxControlToolkit.NoBot: without the client challenge, a postback counts as a bot
// when it comes sooner than ResponseMinimumDelaySeconds after the page was served.
using System;
using System.Web.UI;

namespace AjaxControlToolkit
{
    public class NoBot : Control
    {
        public int ResponseMinimumDelaySeconds
        {
            get { return (int)(ViewState["ResponseMinimumDelaySeconds"] ?? 2); }
            set { ViewState["ResponseMinimumDelaySeconds"] = value; }
        }

        private DateTime ServedAt
        {
            get { return (DateTime)(ViewState["ServedAt"] ?? DateTime.MinValue); }
            set { ViewState["ServedAt"] = value; }
        }

        public bool IsValid
        {
            get
            {
                if (!Page.IsPostBack || ServedAt == DateTime.MinValue) return false;
                return DateTime.UtcNow - ServedAt >= TimeSpan.FromSeconds(ResponseMinimumDelaySeconds);
            }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            if (!Page.IsPostBack) ServedAt = DateTime.UtcNow;
        }

        protected override void Render(HtmlTextWriter writer)
        {
        }
    }
}
