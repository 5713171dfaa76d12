// Stand-in for Winthusiasm.HtmlEditor.HtmlEditor: the HTML is edited as source in a plain textarea
// (no toolbar, no design view); the posted text comes back in Text.
using System.Collections.Specialized;
using System.Text.RegularExpressions;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Winthusiasm.HtmlEditor
{
    public class HtmlEditor : WebControl, IPostBackDataHandler
    {
        public enum ColorSchemeType
        {
            Default,
            Custom,
            VisualStudio,
            Silver,
            Ivory,
            Obsidian
        }

        public HtmlEditor() : base(HtmlTextWriterTag.Textarea)
        {
        }

        public string Text
        {
            get { return (string)ViewState["Text"] ?? string.Empty; }
            set { ViewState["Text"] = value; }
        }

        /// <summary>Shown as the class htmleditor-scheme on the textarea.</summary>
        public ColorSchemeType ColorScheme
        {
            get { return (ColorSchemeType)(ViewState["ColorScheme"] ?? ColorSchemeType.Default); }
            set { ViewState["ColorScheme"] = value; }
        }

        /// <summary>When set, posted &lt;b&gt;, &lt;i&gt; and &lt;u&gt; tags come back as &lt;strong&gt;, &lt;em&gt; and an underlined span.</summary>
        public bool ConvertDeprecatedSyntax
        {
            get { return (bool)(ViewState["ConvertDeprecatedSyntax"] ?? false); }
            set { ViewState["ConvertDeprecatedSyntax"] = value; }
        }

        public static string ConvertDeprecated(string html)
        {
            html = Regex.Replace(html, @"<(/?)b(\s*)>", "<$1strong$2>", RegexOptions.IgnoreCase);
            html = Regex.Replace(html, @"<(/?)i(\s*)>", "<$1em$2>", RegexOptions.IgnoreCase);
            html = Regex.Replace(html, @"<u\s*>", "<span style=\"text-decoration:underline\">", RegexOptions.IgnoreCase);
            return Regex.Replace(html, @"</u\s*>", "</span>", RegexOptions.IgnoreCase);
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            writer.AddAttribute(HtmlTextWriterAttribute.Rows, "20");
            writer.AddAttribute(HtmlTextWriterAttribute.Cols, "80");
            if (string.IsNullOrEmpty(CssClass)) CssClass = "htmleditor-" + ColorScheme.ToString().ToLowerInvariant();
            base.AddAttributesToRender(writer);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.WriteEncodedText(Text);
        }

        protected override void OnPreRender(System.EventArgs e)
        {
            base.OnPreRender(e);
            if (Page != null) Page.RegisterRequiresPostBack(this);
        }

        public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            string posted = postCollection[postDataKey];
            if (posted == null) return false;
            if (ConvertDeprecatedSyntax) posted = ConvertDeprecated(posted);
            if (posted == Text) return false;
            Text = posted;
            return true;
        }

        public void RaisePostDataChangedEvent()
        {
        }
    }
}
