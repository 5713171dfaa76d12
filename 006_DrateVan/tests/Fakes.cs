using System;
using System.Collections.Specialized;
using System.Web;

namespace DrateVan.Tests
{
    /// <summary>The request parts that routing and the filters read.</summary>
    internal sealed class FakeRequest : HttpRequestBase
    {
        private readonly Uri url;

        public FakeRequest(string url)
        {
            this.url = new Uri(url);
        }

        public override Uri Url => url;
        public override string AppRelativeCurrentExecutionFilePath => "~" + Uri.UnescapeDataString(url.AbsolutePath);
        public override string PathInfo => "";
        public override string HttpMethod => "GET";
        public override NameValueCollection Headers { get; } = new NameValueCollection();
        public override NameValueCollection QueryString { get; } = new NameValueCollection();
    }

    internal sealed class FakeContext : HttpContextBase
    {
        private readonly FakeRequest request;

        public FakeContext(string url)
        {
            request = new FakeRequest(url);
        }

        public override HttpRequestBase Request => request;
    }
}
