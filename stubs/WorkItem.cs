// Stand-in for Microsoft.Practices.CompositeUI (the composite UI framework): work items and their
// collections, written from this project's callers only.
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Practices.CompositeUI.Collections;
using Microsoft.Practices.CompositeUI.Commands;
using Microsoft.Practices.CompositeUI.SmartParts;

namespace Microsoft.Practices.CompositeUI
{
    /// <summary>
    /// A container of objects, services, workspaces, commands and child work items. Items,
    /// SmartParts, Workspaces, WorkItems and Commands share one id space; services and workspaces
    /// are also looked up in the parents.
    /// </summary>
    public class WorkItem
    {
        internal readonly List<KeyValuePair<string, object>> Entries = new List<KeyValuePair<string, object>>();
        internal readonly Dictionary<object, List<Action>> Teardowns = new Dictionary<object, List<Action>>(ReferenceComparer.Instance);
        internal EventBroker.EventBrokerService Broker => Parent == null ? (_broker ?? (_broker = new EventBroker.EventBrokerService())) : RootWorkItem.Broker;
        private EventBroker.EventBrokerService _broker;

        public WorkItem()
        {
            Items = new ManagedObjectCollection<object>(this, o => true, false);
            SmartParts = new ManagedObjectCollection<object>(this, o => o.GetType().IsDefined(typeof(SmartPartAttribute), true), false);
            Workspaces = new ManagedObjectCollection<IWorkspace>(this, o => o is IWorkspace, true);
            WorkItems = new ManagedObjectCollection<WorkItem>(this, o => o is WorkItem, false);
            Commands = new CommandCollection(this);
            Services = new ServiceCollection(this);
            UIExtensionSites = new UIExtensionSiteCollection();
        }

        internal WorkItem Parent { get; set; }
        public WorkItem RootWorkItem => Parent == null ? this : Parent.RootWorkItem;
        public ManagedObjectCollection<object> Items { get; }
        public ManagedObjectCollection<object> SmartParts { get; }
        public ManagedObjectCollection<IWorkspace> Workspaces { get; }
        public ManagedObjectCollection<WorkItem> WorkItems { get; }
        public CommandCollection Commands { get; }
        public ServiceCollection Services { get; }
        public UIExtensionSiteCollection UIExtensionSites { get; }

        /// <summary>Called once the work item itself has been built into its parent.</summary>
        protected virtual void OnBuiltUp(string id) { }

        internal void BuiltUp(string id) => OnBuiltUp(id);

        internal object Find(string id) => Entries.FirstOrDefault(e => e.Key == id).Value;

        internal bool Contains(object item) => Entries.Any(e => ReferenceEquals(e.Value, item));

        internal void Store(object item, string id)
        {
            if (Find(id) != null)
                throw new ArgumentException("An object with this id already exists: " + id);
            Entries.Add(new KeyValuePair<string, object>(id, item));
        }

        internal void Forget(object item)
        {
            if (item == null || !Contains(item)) return;
            Entries.RemoveAll(e => ReferenceEquals(e.Value, item));
            if (Teardowns.TryGetValue(item, out List<Action> actions))
            {
                Teardowns.Remove(item);
                actions.ForEach(a => a());
            }
        }

        internal void OnTeardown(object item, Action action)
        {
            if (!Teardowns.TryGetValue(item, out List<Action> actions))
                Teardowns[item] = actions = new List<Action>();
            actions.Add(action);
        }
    }

    internal sealed class ReferenceComparer : IEqualityComparer<object>
    {
        public static readonly ReferenceComparer Instance = new ReferenceComparer();
        public new bool Equals(object x, object y) => ReferenceEquals(x, y);
        public int GetHashCode(object obj) => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj);
    }

    /// <summary>Services by the type they are registered as; a lookup goes up the parents.</summary>
    public class ServiceCollection
    {
        private readonly WorkItem _owner;
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();

        internal ServiceCollection(WorkItem owner) { _owner = owner; }

        public TService Get<TService>() => (TService)Get(typeof(TService));

        internal object Get(Type type)
        {
            for (WorkItem w = _owner; w != null; w = w.Parent)
                if (w.Services._services.TryGetValue(type, out object service))
                    return service;
            return null;
        }

        public void Add<TService>(TService service) => _services[typeof(TService)] = service;

        public TService AddNew<TService, TRegisterAs>() where TService : TRegisterAs
        {
            TService service = (TService)Builder.BuildUp(_owner, typeof(TService), null, null, false);
            _services[typeof(TRegisterAs)] = service;
            return service;
        }
    }

    /// <summary>Named UI elements, such as the shell's main menu.</summary>
    public class UIExtensionSiteCollection
    {
        private readonly Dictionary<string, object> _sites = new Dictionary<string, object>();

        public void RegisterSite(string siteName, object uiElement) => _sites[siteName] = uiElement;

        public object this[string siteName] => _sites.TryGetValue(siteName, out object site) ? site : null;
    }

    /// <summary>A module's entry point; the application builds it and calls Load.</summary>
    public class ModuleInit
    {
        public virtual void Load() { }
    }

    [AttributeUsage(AttributeTargets.Property | AttributeTargets.Parameter)]
    public class ServiceDependencyAttribute : Attribute { }
}

namespace Microsoft.Practices.CompositeUI.Collections
{
    /// <summary>
    /// One kind of object of a work item, kept by id. Adding or creating an object builds it up
    /// (injection, commands, events, nested smart parts).
    /// </summary>
    public class ManagedObjectCollection<TItem>
    {
        private readonly WorkItem _owner;
        private readonly Func<object, bool> _filter;
        private readonly bool _searchParents;

        internal ManagedObjectCollection(WorkItem owner, Func<object, bool> filter, bool searchParents)
        {
            _owner = owner;
            _filter = filter;
            _searchParents = searchParents;
        }

        public void Add(TItem item, string id)
        {
            if (_owner.Contains(item))
                _owner.Store(item, id);
            else
                Builder.BuildUp(_owner, item.GetType(), id, item, true);
        }

        public T AddNew<T>() where T : TItem => AddNew<T>(Guid.NewGuid().ToString());

        public T AddNew<T>(string id) where T : TItem => (T)Builder.BuildUp(_owner, typeof(T), id, null, true);

        public TItem Get(string id)
        {
            for (WorkItem w = _owner; w != null; w = _searchParents ? w.Parent : null)
            {
                object found = w.Find(id);
                if (found != null && _filter(found)) return (TItem)found;
            }
            return default(TItem);
        }

        public T Get<T>(string id) where T : TItem => (T)Get(id);

        public TItem this[string id] => Get(id);

        public void Remove(TItem item) => _owner.Forget(item);

        public ICollection<T> FindByType<T>() where T : TItem =>
            _owner.Entries.Select(e => e.Value).Where(_filter).Distinct(ReferenceComparer.Instance).OfType<T>().ToList();
    }
}
