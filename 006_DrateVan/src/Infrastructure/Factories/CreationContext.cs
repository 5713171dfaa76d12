using System;

namespace DrateVan.Infrastructure.Factories
{
    /// <summary>How ShippingServiceFactory builds the service of one delivery method.</summary>
    public class CreationContext
    {
        public Type ServiceType { get; set; }

        /// <summary>Passed to the service constructor in this order.</summary>
        public object[] CtorParams { get; set; }
    }
}
