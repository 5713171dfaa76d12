// Stand-in for System.Web.Optimization (ASP.NET bundling): BundleTable.Bundles, StyleBundle,
// ScriptBundle and the Styles/Scripts renderers that 006_DrateVan's BundleConfig and layout use.
// Files are not joined or minified: rendering a bundle writes one <link> or <script> tag for each
// file it includes, in order.
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;

namespace System.Web.Optimization
{
    public class Bundle
    {
        private readonly List<string> files = new List<string>();

        public Bundle(string virtualPath)
        {
            Path = virtualPath;
        }

        public string Path { get; private set; }

        public IEnumerable<string> Files
        {
            get { return files; }
        }

        /// <summary>
        /// Paths are kept exactly as given: a wildcard or {version} pattern is not expanded to
        /// matching files, as System.Web.Optimization does, so it renders as that literal URL.
        /// </summary>
        public virtual Bundle Include(params string[] virtualPaths)
        {
            files.AddRange(virtualPaths);
            return this;
        }

        internal virtual string Tag(string url)
        {
            return url;
        }
    }

    public class StyleBundle : Bundle
    {
        public StyleBundle(string virtualPath) : base(virtualPath) { }

        internal override string Tag(string url)
        {
            return "<link href=\"" + HttpUtility.HtmlAttributeEncode(url) + "\" rel=\"stylesheet\"/>";
        }
    }

    public class ScriptBundle : Bundle
    {
        public ScriptBundle(string virtualPath) : base(virtualPath) { }

        internal override string Tag(string url)
        {
            return "<script src=\"" + HttpUtility.HtmlAttributeEncode(url) + "\"></script>";
        }
    }

    public class BundleCollection : IEnumerable<Bundle>
    {
        private readonly List<Bundle> bundles = new List<Bundle>();

        public void Add(Bundle bundle)
        {
            bundles.RemoveAll(b => string.Equals(b.Path, bundle.Path, StringComparison.OrdinalIgnoreCase));
            bundles.Add(bundle);
        }

        public Bundle GetBundleFor(string virtualPath)
        {
            return bundles.FirstOrDefault(b => string.Equals(b.Path, virtualPath, StringComparison.OrdinalIgnoreCase));
        }

        public IEnumerator<Bundle> GetEnumerator()
        {
            return bundles.GetEnumerator();
        }

        Collections.IEnumerator Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public static class BundleTable
    {
        private static readonly BundleCollection bundles = new BundleCollection();

        public static BundleCollection Bundles
        {
            get { return bundles; }
        }
    }

    internal static class BundleRenderer
    {
        /// <summary>
        /// The tag comes from the bundle's own type, so Styles.Render and Scripts.Render give the
        /// same output and a plain Bundle gives bare URLs. In System.Web.Optimization, the renderer
        /// that is called picks the tag.
        /// </summary>
        internal static IHtmlString Render(string[] paths)
        {
            var html = new StringBuilder();
            foreach (var path in paths)
            {
                var bundle = BundleTable.Bundles.GetBundleFor(path);
                if (bundle == null)
                {
                    continue;
                }
                foreach (var file in bundle.Files)
                {
                    html.AppendLine(bundle.Tag(VirtualPathUtility.ToAbsolute(file)));
                }
            }
            return new HtmlString(html.ToString());
        }
    }

    public static class Styles
    {
        public static IHtmlString Render(params string[] paths)
        {
            return BundleRenderer.Render(paths);
        }
    }

    public static class Scripts
    {
        public static IHtmlString Render(params string[] paths)
        {
            return BundleRenderer.Render(paths);
        }
    }
}
