/*
 * Checks the route table that RouteConfig.RegisterRoutes builds before and after the site is
 * configured. It also checks that links and keywords made by SeoBuilder pass their validators and
 * that such a link routes to the category and item actions. Each call to Route builds a fresh
 * RouteCollection and resolves the URL against a fake request, so no routing state carries over
 * between tests.
 */
using System.Web.Routing;
using DrateVan.Infrastructure;
using DrateVan.Infrastructure.Validators;
using Xunit;

namespace DrateVan.Tests
{
    public class RouteTests
    {
        private static RouteData Route(bool configured, string url)
        {
            var routes = new RouteCollection();
            // The flag picks the table. With false, the test below expects even a deep path to
            // reach Home/Config.
            RouteConfig.RegisterRoutes(routes, configured);
            return routes.GetRouteData(new FakeContext("http://127.0.0.1:8061" + url));
        }

        [Theory]
        [InlineData("/some/deep/path/page")]
        public void BeforeSetupEveryAddressGoesToHomeConfig(string url)
        {
            var route = Route(false, url);

            Assert.Equal("Home", route.Values["controller"]);
            Assert.Equal("Config", route.Values["action"]);
        }

        [Fact]
        public void AfterSetupTheSetupAddressGoesToTheAdminSettings()
        {
            var route = Route(true, "/Home/Config");

            Assert.Equal("Admin", route.Values["controller"]);
            Assert.Equal("Settings", route.Values["action"]);
        }

        [Fact]
        public void SeoLinksAreValidAndLeadToTheirGroupAndItem()
        {
            // Surrounding spaces are dropped and letters lowercased, Cyrillic included. Each run
            // of other characters (space, comma, parentheses, "!") becomes a single hyphen, with
            // none left at the ends, so "  Red Wine 0,75 l (Мерло)! " gives
            // "red-wine-0-75-l-мерло".
            var link = SeoBuilder.EncodeSeoLink("  Red Wine 0,75 l (Мерло)! ");
            Assert.Equal("red-wine-0-75-l-мерло", link);
            Assert.True(new SEOLinkValidatorAttribute().IsValid(link));

            // Repeats that differ only in case ("red", "WINE") appear once, in first-seen order,
            // and here "&", "0,75" and "l" yield no keyword.
            var keywords = SeoBuilder.GenerateKeywords("Red wine, red WINE & Merlot 0,75 l");
            Assert.Equal("red,wine,merlot", keywords);
            Assert.True(new KeywordsValidatorAttribute().IsValid(keywords));

            // The bare link at the root routes to the category action; the same link under "/_/"
            // routes to the item action.
            var group = Route(true, "/" + link);
            Assert.Equal("Layout", group.Values["controller"]);
            Assert.Equal("CategoryBySeoLink", group.Values["action"]);
            Assert.Equal(link, group.Values["seoLink"]);

            var item = Route(true, "/_/" + link);
            Assert.Equal("ItemBySeoLink", item.Values["action"]);
            Assert.Equal(link, item.Values["seoLink"]);
        }
    }
}
