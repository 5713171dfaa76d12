/*
 * Row shape for the raw Configuration query in WarehouseProConfiguration.Init: a string Key and
 * Value per row, scoped by UserID.
 */
namespace DrateVan.Models.WarehousePro
{
    public class WarehouseProConfigurationEntity
    {
        public int ID
        {
            get;
            set;
        }

        public string Key
        {
            get;
            set;
        }

        public string Value
        {
            get;
            set;
        }

        public int UserID
        {
            get;
            set;
        }
    }
}
