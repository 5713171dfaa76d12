/*
 * Tests of the licence checks. Each test gets its own temp folder, and the constructor runs
 * Lpk.rDom on it; the first test shows this leaves a serv.lpk file there. Dispose removes the
 * folder. The filter test builds the smallest ActionDescriptor naming HomeController's Index and
 * runs LpkAttribute over a fake request.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Web.Mvc;
using System.Web.Routing;
using DrateVan.Controllers;
using DrateVan.Filters;
using Xunit;

namespace DrateVan.Tests
{
    public class LicenceTests : IDisposable
    {
        /// <summary>
        /// Ends with the directory separator because the tests build paths as folder plus file
        /// name.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "dratevan-lpk-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        public LicenceTests()
        {
            Directory.CreateDirectory(folder);
            Assert.True(Lpk.rDom(folder));
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Gives the filter an action named Index on HomeController; Execute and GetParameters only
        /// return empty values.
        /// </summary>
        private sealed class IndexDescriptor : ActionDescriptor
        {
            public override string ActionName => "Index";
            public override ControllerDescriptor ControllerDescriptor => new ReflectedControllerDescriptor(typeof(HomeController));
            public override object Execute(ControllerContext controllerContext, IDictionary<string, object> parameters) => null;
            public override ParameterDescriptor[] GetParameters() => new ParameterDescriptor[0];
        }

        [Fact]
        public void AHostWithoutLicenceIsSentToTheLicencePage()
        {
            Assert.True(File.Exists(folder + "serv.lpk"));
            // Neither a public host nor a localhost subdomain passes the check.
            Assert.False(Lpk.lpk("shop.example.com"));
            Assert.False(Lpk.lpk("www.localhost"));

            var context = new ControllerContext(new FakeContext("http://shop.example.com:8061/"), new RouteData(), new HomeController());
            var executing = new ActionExecutingContext(context, new IndexDescriptor(), new Dictionary<string, object>());
            new LpkAttribute().OnActionExecuting(executing);

            var redirect = Assert.IsType<RedirectResult>(executing.Result);
            // The redirect goes through the login page with the licence page as its return URL.
            Assert.Equal("~/Account/Login/?returnUrl=/Admin/License", redirect.Url);
        }

        [Fact]
        public void NoLicenceCodeIsTakenWithoutTheMakersKey()
        {
            var before = File.ReadAllText(folder + "serv.lpk");

            // A code that fails the check leaves serv.lpk unchanged and adds no domain names.
            Assert.False(Lpk.Svl("bm90IGEgbGljZW5jZQ==", folder));
            Assert.Equal(before, File.ReadAllText(folder + "serv.lpk"));
            Assert.Empty(Lpk.DomainNames);
        }

        [Fact]
        public void TheSerialNumberOfAHostReadsBackAsTheHost()
        {
            // Case is not kept: the serial reads back lower-cased, and "1234" is rejected with
            // ArgumentException.
            var serial = Lpk.ConvertSp("Shop.Example.com");

            Assert.Equal("115105113115", serial.Substring(0, 12));
            Assert.Equal("shop.example.com", Lpk.ConvertOp(serial));
            Assert.Throws<ArgumentException>(() => Lpk.ConvertOp("1234"));
        }
    }
}
