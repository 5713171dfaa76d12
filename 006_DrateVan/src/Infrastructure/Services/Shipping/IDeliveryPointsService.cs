/*
 * Declares create, read, update and delete operations for delivery points keyed by integer ID,
 * where adding, deleting and updating return success as a bool.
 */
namespace DrateVan.Infrastructure.Services.Shipping
{
	using System.Collections.Generic;
	using DrateVan.Models.Orders;
	using WebMatrix.WebData;
	using DrateVan.Infrastructure.Repositories;
	using DrateVan.Models.Common;
	using DrateVan.Models.WarehousePro;

    public interface IDeliveryPointsService
    {
        IEnumerable<DeliveryPoint> GetDeliveryPoints();

        DeliveryPoint GetDeliveryPoint(int id);

        bool AddDeliveryPoint(DeliveryPoint point);

        bool DeleteDeliveryPoint(int id);

        bool UpdateDeliveryPoint(int id, DeliveryPoint point);
    }
}
