/*
 * Maps rows of the GoodsGroups table; the gallery view model uses ID and Name to fill its group
 * drop-down and selected-group label.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace DrateVan.Models.WarehousePro
{
    [Table("GoodsGroups")]
    public class WarehouseProItemsGroup
    {
        public int ID
        {
            get;
            set;
        }

        public string Name
        {
            get;
            set;
        }

        public string Code
        {
            get;
            set;
        }
    }
}
