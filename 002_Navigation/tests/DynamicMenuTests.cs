/*
 * Tests that DynamicMenu renders its data source as markup that parses as XML. Each test fills
 * DataSource, calls DataBind and then Render, and reads the result with XElement. In vertical mode
 * items nest under the item whose ItemID is their ParentId, inside a "suckerdiv" div and a
 * "menu__tree" list. In horizontal mode the items become one flat bar of anchors.
 */
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using Navigation;
using Xunit;

namespace Navigation.Tests
{
    public class DynamicMenuTests
    {
        // Same defaults as 009's PageModel.MenuDatasourceItem: empty Target and image path.
        private class Item : IMenuDatasourceItem
        {
            public int ItemID { get; set; }
            public int ParentId { get; set; }
            public string Text { get; set; }
            public string Url { get; set; }
            public string Target { get; set; } = "";
            public string ItemImagePath { get; set; } = "";
        }

        /// <summary>
        /// A group's link is its own id as a query string; for example Group(3, 2, "Juice &amp;
        /// Co") gives Url "?groupid=3" and sits under the group with ItemID 2.
        /// </summary>
        private static Item Group(int id, int parentId, string name)
        {
            // As Store.InitVerticalMenu builds a goods group entry.
            return new Item { ItemID = id, ParentId = parentId, Text = name, Url = "?groupid=" + id, ItemImagePath = "images/menuItemsSample.png" };
        }

        [Fact]
        public void VerticalMenuNestsGroupsUnderTheirParents()
        {
            var menu = new DynamicMenu();
            // Drinks (id 2) comes before Food (id 1), and the assertion on roots expects the same
            // order, so top-level items follow the data source order, not their ids. Items with
            // ParentId 0 are the roots here.
            menu.DataSource = new List<IMenuDatasourceItem> { Group(2, 0, "Drinks"), Group(1, 0, "Food"), Group(3, 2, "Juice & Co") };
            menu.DataBind();
            var html = menu.Render();

            // XElement.Parse would throw on a bare "&", so parsing the output that contains "Juice
            // & Co" also shows that the text is escaped.
            var outer = XElement.Parse(html);
            Assert.Equal("suckerdiv", (string)outer.Attribute("class"));
            var top = outer.Element("div").Element("ul");
            Assert.Equal("menu__tree", (string)top.Attribute("id"));
            var roots = top.Elements("li").ToList();
            Assert.Equal(new[] { "Drinks", "Food" }, roots.Select(li => li.Element("span").Element("a").Value));
            Assert.Equal("?groupid=2", (string)roots[0].Element("span").Element("a").Attribute("href"));
            Assert.Equal("images/menuItemsSample.png", (string)roots[0].Element("span").Element("a").Element("span").Element("img").Attribute("src"));
            // Single() requires Drinks to have exactly one child list entry, the Juice group whose
            // ParentId is 2.
            var child = roots[0].Element("ul").Elements("li").Single().Element("span").Element("a");
            Assert.Equal("Juice & Co", child.Value);
            Assert.Equal("?groupid=3", (string)child.Attribute("href"));
            // A group without children gets no nested ul at all, not an empty one.
            Assert.Null(roots[1].Element("ul"));
        }

        [Fact]
        public void HorizontalMenuIsAFlatBarOfLinks()
        {
            // As Site.Master builds the admin bar: only Text, Url and, for the preview, Target.
            var items = new List<IMenuDatasourceItem>
            {
                new Item { Text = "Preview", Url = "../Default.aspx?admin_preview=1", Target = "_blank" },
                new Item { Text = "Reports", Url = "Reports.aspx" },
                new Item { Text = "Exit", Url = "Logout.aspx" }
            };
            var menu = new DynamicMenu();
            menu.OrientationMode = OrientationMode.Horizontal;
            menu.DataSource = items;
            menu.DataBind();

            var bar = XElement.Parse(menu.Render());
            Assert.Equal("menuHorizontal", (string)bar.Attribute("class"));
            var links = bar.Elements().ToList();
            // Every direct child of the bar is an anchor, with no list markup around the links.
            Assert.All(links, a => Assert.Equal("a", a.Name.LocalName));
            Assert.Equal(new[] { "Preview", "Reports", "Exit" }, links.Select(a => a.Value));
            Assert.Equal(new[] { "../Default.aspx?admin_preview=1", "Reports.aspx", "Logout.aspx" }, links.Select(a => (string)a.Attribute("href")));
            // Only Preview sets a Target, and it comes out as the anchor's target attribute.
            Assert.Equal("_blank", (string)links[0].Attribute("target"));
        }
    }
}
