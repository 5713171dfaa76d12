/*
 * Layout manager data: configurations, views, the current configuration text and backup versions.
 */
using System;
using System.Collections.Generic;
using DrateVan.Models.Layout;


namespace DrateVan.Models.ViewModels
{
    public class LayoutManagerModel
    {
        public List<StoreLayoutConfiguration> Configurations { get; set; }
        public List<StoreLayoutView> Views { get; set; }
        public String Configuration { get; set; }
        public List<StoreLayoutConfiguration> BackupVersions { get; set; }
    }
}
