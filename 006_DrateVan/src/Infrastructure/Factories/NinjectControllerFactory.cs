using System;
using System.Web.Mvc;
using System.Web.Routing;
using Ninject;

namespace DrateVan.Infrastructure.Factories
{
    /// <summary>Builds the controllers through the common kernel, so their services are injected.</summary>
    public class NinjectControllerFactory : DefaultControllerFactory
    {
        protected override IController GetControllerInstance(RequestContext requestContext, Type controllerType)
        {
            if (controllerType == null)
            {
                // Lets the default factory answer 404 for an unknown controller.
                return base.GetControllerInstance(requestContext, controllerType);
            }
            return (IController)NinjectCommonFactory.Kernel.Get(controllerType);
        }
    }
}
