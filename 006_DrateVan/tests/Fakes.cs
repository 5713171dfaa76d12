/*
 * Test doubles for the web stack and the data layer. A request and context carry just enough of
 * HttpRequestBase and HttpContextBase for route matching and action filters. A generic repository
 * over a list lets services run without a database. Tests fill ListRepository.Rows directly and
 * read it back to see what a service added or removed.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Linq.Expressions;
using System.Web;
using DrateVan.Infrastructure.Repositories;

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

    /// <summary>A repository over a list, for the store's own tables.</summary>
    internal sealed class ListRepository<T> : IGenericRepository<T> where T : class
    {
        public readonly List<T> Rows = new List<T>();
        public IQueryable<T> GetAll() => Rows.AsQueryable();
        public IQueryable<T> FindBy(Expression<Func<T, bool>> predicate) => Rows.AsQueryable().Where(predicate);
        /// <summary>
        /// Navigation-property names are ignored, since list rows already hold their references.
        /// </summary>
        public IQueryable<T> FindBy(Expression<Func<T, bool>> predicate, params string[] navigationProperties) => FindBy(predicate);
        public void Add(T entity) => Rows.Add(entity);
        public void Delete(T entity) => Rows.Remove(entity);
        /// <summary>
        /// Edit does nothing because changes to objects in Rows are already visible; Save always
        /// reports success.
        /// </summary>
        public void Edit(T entity) { }
        public bool Save() => true;
        public void Refresh() { }
        /// <summary>
        /// Raw SQL cannot run over a list, so any service path that needs it fails the test with
        /// NotSupportedException.
        /// </summary>
        public int RunRawQuery(string sql, params object[] parameters) => throw new NotSupportedException();
        public IEnumerable<K> RunQuery<K>(string sql, params object[] parameters) => throw new NotSupportedException();
        public void Dispose() { }
    }
}
