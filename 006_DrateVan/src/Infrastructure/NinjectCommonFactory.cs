/*
 * Builds one Ninject kernel lazily on first use and exposes it for controller creation and other
 * lookups. Construction runs in a fixed order. First every concrete module type of the assembly is
 * loaded, then an open-generic repository binding is added, and last a scan binds the service
 * interfaces that are still unbound.
 */
using System;
using System.Linq;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.DBContext;
using Ninject;
using Ninject.Modules;

namespace DrateVan.Infrastructure
{
    /// <summary>
    /// The one kernel of the store: the modules of this assembly (CustomNinjectModule), every
    /// repository a service asks for (IGenericRepository&lt;T&gt; over ECommerceProDataContext), and
    /// each service interface that no module binds, to its one implementation here.
    /// </summary>
    public static class NinjectCommonFactory
    {
        /// <summary>
        /// Lazy&lt;T&gt; in its default mode runs CreateKernel once, even when several threads ask
        /// at the same time.
        /// </summary>
        private static readonly Lazy<IKernel> kernel = new Lazy<IKernel>(CreateKernel);

        public static IKernel Kernel
        {
            get { return kernel.Value; }
        }

        public static object GetInstance(Type type)
        {
            return Kernel.Get(type);
        }

        private static IKernel CreateKernel()
        {
            var result = new StandardKernel();
            var assembly = typeof(NinjectCommonFactory).Assembly;

            foreach (var moduleType in assembly.GetTypes().Where(t => typeof(INinjectModule).IsAssignableFrom(t) && !t.IsAbstract))
            {
                // Activator needs each module to have a public parameterless constructor.
                result.Load((INinjectModule)Activator.CreateInstance(moduleType));
            }

            // For IGenericRepository<StorePage>, GenericArguments[0] is StorePage, and a
            // GenericRepository<ECommerceProDataContext, StorePage> is created.
            result.Bind(typeof(IGenericRepository<>)).ToMethod(context =>
                Activator.CreateInstance(typeof(GenericRepository<,>).MakeGenericType(typeof(ECommerceProDataContext), context.GenericArguments[0])));

            var types = assembly.GetTypes();
            foreach (var service in types.Where(t => t.IsInterface && t.Namespace != null && t.Namespace.StartsWith("DrateVan.Infrastructure.Services")))
            {
                // Modules are loaded first, so an interface that a module binds keeps the module's
                // binding.
                if (result.GetBindings(service).Any())
                {
                    continue;
                }
                var implementations = types.Where(t => t.IsClass && !t.IsAbstract && service.IsAssignableFrom(t)).ToList();
                // An interface with no implementation, or with several, stays unbound.
                if (implementations.Count == 1)
                {
                    result.Bind(service).To(implementations[0]);
                }
            }

            return result;
        }
    }
}
