/*
 * Two string lists of item options, held separately for display or selection.
 */
using System;
using System.Collections.Generic;
using System.Web;
using DrateVan.Models.WarehousePro;

namespace DrateVan.Models.ViewModels
{
    public class ItemOptionsViewModel
    {
        public List<String> OptionsList1 { get; set; }
        public List<String> OptionsList2 { get; set; }
    }
}
