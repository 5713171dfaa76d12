// Stand-in for AjaxControlToolkit.FilteredTextBoxExtender: the allowed characters become an HTML
// pattern on the target, which the browser checks instead of a filtering script.
using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    [Flags]
    public enum FilterTypes
    {
        Custom = 1,
        Numbers = 2,
        UppercaseLetters = 4,
        LowercaseLetters = 8
    }

    public class FilteredTextBoxExtender : ExtenderControlBase
    {
        public FilterTypes FilterType
        {
            get { return (FilterTypes)(ViewState["FilterType"] ?? FilterTypes.Custom); }
            set { ViewState["FilterType"] = value; }
        }

        public string ValidChars
        {
            get { return (string)ViewState["ValidChars"] ?? string.Empty; }
            set { ViewState["ValidChars"] = value; }
        }

        /// <summary>The characters the filter lets through, as a regular expression class.</summary>
        public string CharacterClass
        {
            get
            {
                var chars = new StringBuilder();
                if ((FilterType & FilterTypes.Numbers) != 0) chars.Append("0-9");
                if ((FilterType & FilterTypes.UppercaseLetters) != 0) chars.Append("A-Z");
                if ((FilterType & FilterTypes.LowercaseLetters) != 0) chars.Append("a-z");
                if ((FilterType & FilterTypes.Custom) != 0) chars.Append(Regex.Escape(ValidChars).Replace("]", "\\]").Replace("-", "\\-"));
                return chars.Length == 0 ? string.Empty : "[" + chars + "]";
            }
        }

        protected override void Extend(WebControl target)
        {
            string characters = CharacterClass;
            // Browsers check an HTML pattern only when the form is submitted. The toolkit's
            // extender, by contrast, stops disallowed characters as they are typed.
            if (characters.Length > 0) target.Attributes["pattern"] = characters + "*";
            if (FilterType == FilterTypes.Numbers) target.Attributes["inputmode"] = "numeric";
        }
    }
}
