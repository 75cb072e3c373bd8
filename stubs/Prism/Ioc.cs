// Stands in for Prism (Prism.Core / Prism.Wpf / Prism.Unity): container abstraction over the served Unity container.
using System;
using Prism.Services.Dialogs;
using Unity;
using Unity.Lifetime;

namespace Prism.Ioc
{
    /// <summary>
    /// Prism's IContainerProvider can also resolve with extra constructor parameters; here a type
    /// resolves only by type and name.
    /// </summary>
    public interface IContainerProvider
    {
        object Resolve(Type type);
        object Resolve(Type type, string name);
    }

    /// <summary>
    /// Prism's IContainerRegistry has more members, such as IsRegistered, RegisterScoped and
    /// factory registrations; only these three are here.
    /// </summary>
    public interface IContainerRegistry
    {
        IContainerRegistry Register(Type from, Type to, string name = null);
        IContainerRegistry RegisterSingleton(Type from, Type to, string name = null);
        IContainerRegistry RegisterInstance(Type type, object instance);
    }

    public interface IContainerExtension : IContainerProvider, IContainerRegistry { }

    public static class IContainerProviderExtensions
    {
        public static T Resolve<T>(this IContainerProvider provider) => (T)provider.Resolve(typeof(T));

        public static T Resolve<T>(this IContainerProvider provider, string name) => (T)provider.Resolve(typeof(T), name);
    }

    public static class IContainerRegistryExtensions
    {
        public static IContainerRegistry Register<TFrom, TTo>(this IContainerRegistry r, string name = null) where TTo : TFrom => r.Register(typeof(TFrom), typeof(TTo), name);

        public static IContainerRegistry Register<T>(this IContainerRegistry r) => r.Register(typeof(T), typeof(T));

        public static IContainerRegistry RegisterSingleton<TFrom, TTo>(this IContainerRegistry r, string name = null) where TTo : TFrom => r.RegisterSingleton(typeof(TFrom), typeof(TTo), name);

        public static IContainerRegistry RegisterSingleton<T>(this IContainerRegistry r) => r.RegisterSingleton(typeof(T), typeof(T));

        public static IContainerRegistry RegisterInstance<T>(this IContainerRegistry r, T instance) => r.RegisterInstance(typeof(T), instance);

        // A view reached by name through IRegion.RequestNavigate.
        public static IContainerRegistry RegisterForNavigation<TView>(this IContainerRegistry r, string name = null) => r.Register(typeof(object), typeof(TView), name ?? typeof(TView).Name);

        // A dialog reached by name through IDialogService; its view model is built from the container when the dialog opens.
        public static IContainerRegistry RegisterDialog<TView, TViewModel>(this IContainerRegistry r, string name = null) where TViewModel : IDialogAware
        {
            DialogService.ViewModelTypes[name ?? typeof(TView).Name] = typeof(TViewModel);
            return r.Register(typeof(object), typeof(TView), name ?? typeof(TView).Name);
        }

        public static IContainerRegistry RegisterDialog<TView>(this IContainerRegistry r, string name = null) => r.Register(typeof(object), typeof(TView), name ?? typeof(TView).Name);

        public static IContainerRegistry RegisterDialogWindow<TWindow>(this IContainerRegistry r, string name) where TWindow : IDialogWindow => r.Register(typeof(IDialogWindow), typeof(TWindow), name);
    }

    public static class ContainerLocator
    {
        static Lazy<IContainerExtension> _lazy;

        public static IContainerExtension Current => _lazy?.Value;

        public static IContainerProvider Container => Current;

        public static void SetContainerExtension(Func<IContainerExtension> factory) => _lazy = new Lazy<IContainerExtension>(factory);
    }
}

namespace Prism.Unity
{
    using Prism.Ioc;

    public class UnityContainerExtension : IContainerExtension
    {
        public IUnityContainer Instance { get; }

        public UnityContainerExtension() : this(new UnityContainer()) { }

        public UnityContainerExtension(IUnityContainer container)
        {
            Instance = container;
            container.RegisterInstance<IContainerExtension>(this);
            container.RegisterInstance<IContainerProvider>(this);
            container.RegisterInstance<IContainerRegistry>(this);
        }

        public object Resolve(Type type) => Instance.Resolve(type);

        public object Resolve(Type type, string name) => Instance.Resolve(type, name);

        public IContainerRegistry Register(Type from, Type to, string name = null) { Instance.RegisterType(from, to, name); return this; }

        public IContainerRegistry RegisterSingleton(Type from, Type to, string name = null) { Instance.RegisterType(from, to, name, new ContainerControlledLifetimeManager()); return this; }

        public IContainerRegistry RegisterInstance(Type type, object instance) { Instance.RegisterInstance(type, instance); return this; }
    }
}
