/*
 * Data for layout configuration: the stored configuration text and the available views.
 */
using System;
using System.Collections.Generic;
using DrateVan.Models.Layout;

namespace DrateVan.Models.ViewModels
{
    public class LayoutConfigViewModel
    {
        public String StoredConfiguration;
        public List<LayoutItem> AvailableViews;
    }

    /// <summary>
    /// LayoutItem nests through ViewsList, so views form a tree. PageName is the only property; the
    /// rest are public fields.
    /// </summary>
    public class LayoutItem
    {
        public String PageName { get; set; }
        public String ItemName;
        public List<LayoutItem> ViewsList;
        public String BindElement;
        public String ReloadOnTransition;
    }
}
