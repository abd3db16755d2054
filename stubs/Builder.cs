// Stand-in for Microsoft.Practices.ObjectBuilder and the composite UI framework's build-up:
// attribute-driven construction and injection, written from this project's callers only.
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Practices.CompositeUI.Commands;
using Microsoft.Practices.CompositeUI.EventBroker;
using Microsoft.Practices.CompositeUI.SmartParts;
using Microsoft.Practices.ObjectBuilder;

namespace Microsoft.Practices.ObjectBuilder
{
    [AttributeUsage(AttributeTargets.Constructor)]
    public class InjectionConstructorAttribute : Attribute { }

    [AttributeUsage(AttributeTargets.Method)]
    public class InjectionMethodAttribute : Attribute { }

    [AttributeUsage(AttributeTargets.Parameter)]
    public class DependencyAttribute : Attribute
    {
        /// <summary>
        /// Only a name is carried here. ObjectBuilder's attribute also lets the caller set the type
        /// to create, what happens when nothing is found, and the search mode, none of which this
        /// stub has.
        /// </summary>
        public string Name { get; set; }
    }

    /// <summary>
    /// This stub allows the attribute only on properties, unlike ObjectBuilder, which also allows
    /// it on constructor parameters.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class CreateNewAttribute : Attribute { }
}

namespace Microsoft.Practices.CompositeUI
{
    /// <summary>
    /// Builds an object in a work item: constructor choice and parameters, [ServiceDependency]
    /// and [CreateNew] properties, [InjectionMethod] methods, then command handlers,
    /// event publications and subscriptions, and for a control its nested smart parts and
    /// workspaces.
    /// </summary>
    internal static class Builder
    {
        private const BindingFlags Members = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;

        public static object BuildUp(WorkItem workItem, Type type, string id, object existing, bool store)
        {
            object item = existing ?? Create(workItem, type);
            if (item is WorkItem child && child != workItem)
                child.Parent = workItem;
            if (store)
                workItem.Store(item, id ?? Guid.NewGuid().ToString());
            if (item is ValueType || item is string)
                return item;

            foreach (PropertyInfo property in item.GetType().GetProperties(Members).Where(p => p.CanWrite))
            {
                if (property.IsDefined(typeof(ServiceDependencyAttribute), true))
                    property.SetValue(item, Service(workItem, property.PropertyType, property.Name));
                else if (property.IsDefined(typeof(CreateNewAttribute), true))
                    property.SetValue(item, BuildUp(workItem, property.PropertyType, null, null, true));
            }
            foreach (MethodInfo method in item.GetType().GetMethods(Members).Where(m => m.IsDefined(typeof(InjectionMethodAttribute), true)))
                method.Invoke(item, null);

            CommandCollection.Wire(workItem, item);
            EventBrokerService.Wire(workItem, item);
            if (item is Control control)
                AddNestedParts(workItem, control, control);
            if (item is WorkItem built && built != workItem)
                built.BuiltUp(id);
            return item;
        }

        private static object Create(WorkItem workItem, Type type)
        {
            ConstructorInfo[] constructors = type.GetConstructors();
            ConstructorInfo constructor = constructors.FirstOrDefault(c => c.IsDefined(typeof(InjectionConstructorAttribute), true))
                ?? (constructors.Length == 1 ? constructors[0] : type.GetConstructor(Type.EmptyTypes));
            if (constructor == null)
                throw new InvalidOperationException("No constructor to build " + type.FullName);
            object[] arguments = constructor.GetParameters().Select(p =>
                p.IsDefined(typeof(DependencyAttribute), true)
                    ? Dependency(workItem, p.ParameterType, p.GetCustomAttribute<DependencyAttribute>(true))
                    : Service(workItem, p.ParameterType, p.Name)).ToArray();
            return constructor.Invoke(arguments);
        }

        private static object Service(WorkItem workItem, Type type, string name)
        {
            if (typeof(WorkItem).IsAssignableFrom(type))
                return workItem;
            return workItem.Services.Get(type)
                ?? throw new InvalidOperationException("Missing service " + type.FullName + " for " + name);
        }

        /// <summary>The object with that id in the work item or a parent; a new one if there is none.</summary>
        private static object Dependency(WorkItem workItem, Type type, DependencyAttribute dependency)
        {
            for (WorkItem w = workItem; w != null; w = w.Parent)
            {
                object found = w.Find(dependency.Name);
                if (type.IsInstanceOfType(found)) return found;
            }
            return BuildUp(workItem, type, dependency.Name, null, true);
        }

        /// <summary>
        /// Child controls marked [SmartPart], and workspaces, join the work item under their Name
        /// and are built in turn; other children are searched further.
        /// </summary>
        private static void AddNestedParts(WorkItem workItem, Control owner, Control control)
        {
            foreach (Control child in control.Controls)
            {
                if (child.GetType().IsDefined(typeof(SmartPartAttribute), true) || child is IWorkspace)
                {
                    if (workItem.Contains(child)) continue;
                    string id = string.IsNullOrEmpty(child.Name) || workItem.Find(child.Name) != null ? null : child.Name;
                    BuildUp(workItem, child.GetType(), id, child, true);
                    workItem.OnTeardown(owner, () => workItem.Forget(child));
                }
                else
                    AddNestedParts(workItem, owner, child);
            }
        }
    }
}
