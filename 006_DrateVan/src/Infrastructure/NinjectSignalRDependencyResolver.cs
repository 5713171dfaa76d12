/*
 * Lets SignalR resolve its services from a Ninject kernel first and fall back to SignalR's own
 * default resolver.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using Ninject;
using Microsoft.AspNet.SignalR;
namespace DrateVan.Infrastructure
{
    public class NinjectSignalRDependencyResolver : DefaultDependencyResolver
    {
        private readonly IKernel _kernel;

        public NinjectSignalRDependencyResolver(IKernel kernel)
        {
            _kernel = kernel;
        }

        public override object GetService(Type serviceType)
        {
            // TryGet yields null for an unresolvable type, which hands the lookup to the default
            // resolver.
            return _kernel.TryGet(serviceType) ?? base.GetService(serviceType);
        }

        public override IEnumerable<object> GetServices(Type serviceType)
        {
            // Returns the kernel's instances first, followed by the default resolver's instances.
            return _kernel.GetAll(serviceType).Concat(base.GetServices(serviceType));
        }
    }
}
