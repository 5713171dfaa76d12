/*
 * Builds HTML markup for a navigation menu from a flat list of items that point to their parent by
 * id. DataBind picks the items whose ParentId equals RootIdentifier. In horizontal mode it writes
 * them as a single row of links. Otherwise it writes nested lists, with generateSubTree recursing
 * into each item's children. All output collects in one StringBuilder that Render returns, so
 * DataSource and the style properties must be set before DataBind runs.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
namespace Navigation
{
    /// <summary>
    /// Том ниже представлен кдсс класс реализующий динамические меню
    /// </summary>
    public class DynamicMenu
    {
        /// <summary>
        /// Shared output buffer: DataBind and generateSubTree append to it and Render reads it.
        /// Nothing here clears it, so a second DataBind call appends another copy of the menu after
        /// the first.
        /// </summary>
        private StringBuilder menuHtmlCode = new StringBuilder();
        /// <summary>
        /// Holds the ids that generateSubTree has already expanded, stored boxed so that Contains
        /// compares them by value. An id is recorded before its children are searched, so a
        /// ParentId cycle, or an id reached twice, stops at that point instead of recursing again.
        /// </summary>
        private ArrayList addedItems = new ArrayList();
        /// <summary>
        /// Gets or sets root node identifier
        /// </summary>
        public int RootIdentifier
        {
            get
            {
                return rootIdentifier;
            }
            set
            {
                rootIdentifier = value;
            }
        }
        /// <summary>
        /// Gets or sets Data Source 
        /// </summary>
        public IEnumerable<IMenuDatasourceItem> DataSource
        {
            get;
            set;
        }
        /// <summary>
        /// Gets or sets menu orientation
        /// </summary>
        public OrientationMode OrientationMode
        {
            get;
            set;
        }
        /// <summary>
        /// Gets js loader: the menu script (Scripts/menu.js beside the page, which defines
        /// buildsubmenus) and its call on load
        /// </summary>
        public string JavaScriptLoader
        {
            get
            {
                // The script path is relative, so the browser resolves it against the page's own
                // URL.
                return "<script type=\"text/javascript\" src=\"" + javaScriptPath + "\"></script>" + jScriptLoader;
            }
        }
        /// <summary>
        /// Gets or sets menu IE hack css class
        /// </summary>
        public string MenuIEHackCssClass
        {
            get { return menuIEHackCssClass; }
            set { menuIEHackCssClass = value; }
        }
        /// <summary>
        /// Gets or sets menu container css class
        /// </summary>
        public string MenuContainerCssClass
        {
            get { return menuContainerCssClass; }
            set { menuContainerCssClass = value; }
        }
        /// <summary>
        /// Gets or sets menu first level css class
        /// </summary>
        public string MenuFirstLevelCssClass
        {
            get { return menuFirstLevelCssClass; }
            set { menuFirstLevelCssClass = value; }
        }
        /// <summary>
        /// Gets or sets item image css class
        /// </summary>
        public string MenuItemImageCssClass
        {
            get { return menuItemImageCssClass; }
            set { menuItemImageCssClass = value; }
        }
        /// <summary>
        /// Gets or sets item link css class
        /// </summary>
        public string MenuItemLinkCssClass { get; set; }
        /// <summary>
        /// Gets or set menu horizontal item css class
        /// </summary>
        public string MenuItemHorizontalCssClass { get; set; }
        /// <summary>
        /// Registers buildsubmenus for the window load event, using addEventListener or, where only
        /// that exists, attachEvent. This makes it run after the menu markup is in the page.
        /// </summary>
        private const string jScriptLoader = "<script type=\"text/javascript\">if (window.addEventListener)window.addEventListener(\"load\", buildsubmenus, false); else if (window.attachEvent) window.attachEvent(\"onload\", buildsubmenus);</script>";
        private string menuIEHackCssClass = "suckerdiv";
        private string menuContainerCssClass = "menu__";
        private string menuFirstLevelCssClass = "menu__tree";
        private string menuItemImageCssClass = "ItemImageCssClass";
        private  const string javaScriptPath="Scripts/menu.js";
        /// <summary>
        /// Defaults to 0, so unless it is set, items with ParentId 0 form the top level.
        /// </summary>
        private int rootIdentifier;
        /// <summary>
        /// Top-level items, collected by DataBind in DataSource order.
        /// </summary>
        private List<IMenuDatasourceItem> categoryItems;
        /// <summary>
        /// Том ниже метод реализующий рекурсивный проход по узлам дерева....
        /// </summary>
        /// <param name="id"></param>
        private void generateSubTree(int id)
        {
            // Returning here still leaves the caller's link in place, so an already-expanded id
            // shows as a leaf without its children repeated.
            if (addedItems.Contains(id))
            {
                return;
            }
            addedItems.Add(id);
            List<IMenuDatasourceItem> matchedList = new List<IMenuDatasourceItem>();
            // Each call scans the whole DataSource, so rendering costs one full pass per expanded
            // item.
            foreach (var node in this.DataSource)
            {
                if (node.ParentId == id)
                {
                    matchedList.Add(node);
                }
            }
            // Leaves return before any output, so no empty <ul> is written under them.
            if (matchedList.Count == 0)
            {
                return;
            }

            // Example: items A (id 1, parent 0) and B (id 2, parent 1) with root 0 give A's <li>,
            // then <ul><li>B</li></ul>, then A's closing </li>.
            menuHtmlCode.Append("<ul>");
            foreach (var node in matchedList)
            {
                menuHtmlCode.Append("<li>");
                menuHtmlCode.Append(string.Format("<span class='{0}'><a href=\"{1}\" target=\"{2}\">",MenuItemLinkCssClass,htmlEncode(node.Url),htmlEncode(node.Target)));
                if (!string.IsNullOrEmpty(node.ItemImagePath))
                {
                    menuHtmlCode.Append(string.Format("<span class='{0}'><img  src='{1}' alt='' /></span>", MenuItemImageCssClass, htmlEncode(node.ItemImagePath)));
                }
                menuHtmlCode.Append(htmlEncode(node.Text));
                menuHtmlCode.Append("</a></span>");
                // The recursion runs before </li> is written, so the child list nests inside this
                // item's element.
                generateSubTree(node.ItemID);
                menuHtmlCode.Append("</li>");
            }

            menuHtmlCode.Append("</ul>");
        }


        private static string htmlEncode(string value)
        {
            // Null or empty values are returned unchanged; string.Format then writes a null as an
            // empty string.
            if (string.IsNullOrEmpty(value))
            {
                return value;
            }
            StringBuilder encoded = new StringBuilder(value.Length);
            foreach (char c in value)
            {
                // Example: Tom & "Jerry" becomes Tom &amp; &quot;Jerry&quot;. Replacing these five
                // characters lets values sit inside single- or double-quoted attributes and
                // element text without closing them.
                switch (c)
                {
                    case '&': encoded.Append("&amp;"); break;
                    case '<': encoded.Append("&lt;"); break;
                    case '>': encoded.Append("&gt;"); break;
                    case '"': encoded.Append("&quot;"); break;
                    case '\'': encoded.Append("&#39;"); break;
                    default: encoded.Append(c); break;
                }
            }
            return encoded.ToString();
        }

        /// <summary>
        /// Databind method
        /// </summary>
        public void DataBind()
        {
            // Rebuilt on each call from the current DataSource, taking only the direct children of
            // RootIdentifier.
            categoryItems = new List<IMenuDatasourceItem>();
            foreach (var categoryItem in DataSource)
            {
                if (categoryItem.ParentId == rootIdentifier)
                {
                    categoryItems.Add(categoryItem);
                }
            }
            // Any value other than Horizontal, including the default 0 that names no member, takes
            // the nested-list branch.
            if (this.OrientationMode == OrientationMode.Horizontal)
            {
                menuHtmlCode.Append("<div class=\"menuHorizontal\">");
                foreach (var menuItem in categoryItems)
                {
                    if (!string.IsNullOrEmpty(menuItem.ItemImagePath))
                    {
                        // In this mode the image is written as a sibling just before the link, not
                        // inside it, and no deeper levels are rendered.
                        menuHtmlCode.Append(string.Format("<img class='{0}' src='{1}' alt='' />", this.MenuItemImageCssClass, htmlEncode(menuItem.ItemImagePath)));  
                    }   
                    menuHtmlCode.Append(string.Format("<a class=\"{0}\" href=\"{1}\" target=\"{2}\">{3}</a>", this.MenuItemHorizontalCssClass, htmlEncode(menuItem.Url),htmlEncode(menuItem.Target),htmlEncode(menuItem.Text)));
                }
                menuHtmlCode.Append("</div>");
            }
            else
            {
                // The two wrapper divs and the id of the outer list come from the css properties;
                // the nested lists written by generateSubTree carry no class.
                menuHtmlCode.Append(string.Format("<div class=\"{0}\"><div class=\"{1}\"><ul id=\"{2}\">", this.MenuIEHackCssClass, this.MenuContainerCssClass,this.MenuFirstLevelCssClass));
                foreach (var rootNode in categoryItems)
                {
                    // A top-level item whose id was already expanded is skipped entirely. For
                    // example, if two roots share an ItemID, only the first is written.
                    if (!addedItems.Contains(rootNode.ItemID))
                    {
                        menuHtmlCode.Append("<li>");
                        menuHtmlCode.Append(string.Format("<span class='{0}'><a href=\"{1}\" target=\"{2}\">", MenuItemLinkCssClass, htmlEncode(rootNode.Url), htmlEncode(rootNode.Target)));
                        if (!string.IsNullOrEmpty(rootNode.ItemImagePath))
                        {
                            menuHtmlCode.Append(string.Format("<span class='{0}'><img src='{1}' alt='' /></span>", MenuItemImageCssClass, htmlEncode(rootNode.ItemImagePath)));
                        }  
                        menuHtmlCode.Append(htmlEncode(rootNode.Text));
                        menuHtmlCode.Append("</a></span>");
                        // Passing the root's id here also records it in addedItems, which is what
                        // the check above relies on.
                        generateSubTree(rootNode.ItemID);
                        menuHtmlCode.Append("</li>");
                    }
                }
                menuHtmlCode.Append("</ul></div></div>");
            }
        }
        /// <summary>
        /// Returns menu html code
        /// </summary>
        /// <returns></returns>
        public string Render()
        {
            // Returns the accumulated markup, or an empty string if DataBind has not run.
            return menuHtmlCode.ToString();
        }
    }
}
