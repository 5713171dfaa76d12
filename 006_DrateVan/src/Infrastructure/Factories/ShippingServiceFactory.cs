/*
 * Maps each delivery method to the type and constructor arguments of its shipping service, and
 * builds a new service on every lookup, either by method or by the method stored on an order. The
 * registrations live in one static dictionary that all requests share, guarded by a lock.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Infrastructure.Services.Shipping;
using DrateVan.Models.DBContext;
using DrateVan.Models.Orders;

namespace DrateVan.Infrastructure.Factories
{
    /// <summary>
    /// The shipping service of each delivery method, registered at start (Global.asax) and built
    /// on each request from its creation context.
    /// </summary>
    public static class ShippingServiceFactory
    {
        private static readonly Dictionary<DeliveryMethod, CreationContext> services = new Dictionary<DeliveryMethod, CreationContext>();

        /// <summary>
        /// Registering a method again replaces its earlier context.
        /// </summary>
        public static void RegisterService(DeliveryMethod method, CreationContext context)
        {
            lock (services)
            {
                services[method] = context;
            }
        }

        public static IShippingService GetInstance(DeliveryMethod method)
        {
            CreationContext context;
            lock (services)
            {
                // The lock covers only the lookup, and the service is built outside it. An
                // unregistered method throws rather than returning null.
                if (!services.TryGetValue(method, out context))
                {
                    throw new InvalidOperationException("No shipping service is registered for " + method + ".");
                }
            }
            // Activator picks the constructor that matches CtorParams, and each call yields a
            // separate instance.
            return (IShippingService)Activator.CreateInstance(context.ServiceType, context.CtorParams);
        }

        /// <summary>The service of the delivery method the order was placed with.</summary>
        public static IShippingService GetInstance(int orderId)
        {
            using (var orders = new GenericRepository<ECommerceProDataContext, StoreOrder>())
            {
                var order = orders.FindBy(x => x.ID == orderId).FirstOrDefault();
                // A missing order throws. The repository is disposed only after the service has
                // been built.
                if (order == null)
                {
                    throw new ArgumentException("Order " + orderId + " was not found.");
                }
                return GetInstance(order.DeliveryMethod);
            }
        }
    }
}
