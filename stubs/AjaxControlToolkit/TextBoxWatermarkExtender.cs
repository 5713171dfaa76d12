// Stand-in for AjaxControlToolkit.TextBoxWatermarkExtender: the watermark becomes the target's
// HTML placeholder.
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class TextBoxWatermarkExtender : ExtenderControlBase
    {
        public string WatermarkText
        {
            get { return (string)ViewState["WatermarkText"] ?? string.Empty; }
            set { ViewState["WatermarkText"] = value; }
        }

        /// <summary>
        /// This stub ignores it; the toolkit applies this class while the watermark shows.
        /// </summary>
        public string WatermarkCssClass
        {
            get { return (string)ViewState["WatermarkCssClass"] ?? string.Empty; }
            set { ViewState["WatermarkCssClass"] = value; }
        }

        protected override void Extend(WebControl target)
        {
            if (WatermarkText.Length > 0) target.Attributes["placeholder"] = WatermarkText;
        }
    }
}
