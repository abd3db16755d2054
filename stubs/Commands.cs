// Stand-in for Microsoft.Practices.CompositeUI.Commands (the composite UI framework's commands),
// written from this project's callers only.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace Microsoft.Practices.CompositeUI.Commands
{
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public class CommandHandlerAttribute : Attribute
    {
        public CommandHandlerAttribute(string commandName) { CommandName = commandName; }
        public string CommandName { get; }
    }

    /// <summary>A named command: its handlers run when one of its invokers raises its event.</summary>
    public class Command
    {
        private readonly List<Delegate> _handlers = new List<Delegate>();

        public void AddInvoker(object invoker, string eventName)
        {
            EventInfo eventInfo = invoker.GetType().GetEvent(eventName)
                ?? throw new ArgumentException("No event " + eventName + " on " + invoker.GetType().FullName);
            eventInfo.AddEventHandler(invoker, Relay.For(eventInfo.EventHandlerType, (sender, e) => Execute(sender, e)));
        }

        internal void Execute(object sender, object e)
        {
            foreach (Delegate handler in _handlers.ToList())
                handler.DynamicInvoke(sender, e);
        }

        internal void AddHandler(Delegate handler) => _handlers.Add(handler);
        internal void RemoveHandler(Delegate handler) => _handlers.Remove(handler);
    }

    /// <summary>The commands of a work item; asking for a name that none holds creates it.</summary>
    public class CommandCollection
    {
        private readonly WorkItem _owner;

        internal CommandCollection(WorkItem owner) { _owner = owner; }

        public Command this[string name]
        {
            get
            {
                for (WorkItem w = _owner; w != null; w = w.Parent)
                    if (w.Find(name) is Command found) return found;
                Command command = new Command();
                _owner.Store(command, name);
                return command;
            }
        }

        internal static void Wire(WorkItem workItem, object item)
        {
            foreach (MethodInfo method in item.GetType().GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance))
                foreach (CommandHandlerAttribute handler in method.GetCustomAttributes<CommandHandlerAttribute>(true))
                {
                    Command command = workItem.Commands[handler.CommandName];
                    Delegate call = Delegate.CreateDelegate(typeof(Action<object, EventArgs>), item, method);
                    command.AddHandler(call);
                    workItem.OnTeardown(item, () => command.RemoveHandler(call));
                }
        }
    }

    /// <summary>Makes a delegate of any (sender, args) event type that calls one action.</summary>
    internal sealed class Relay
    {
        private readonly Action<object, object> _action;
        private Relay(Action<object, object> action) { _action = action; }

        private void Raise<TArgs>(object sender, TArgs e) => _action(sender, e);

        public static Delegate For(Type handlerType, Action<object, object> action)
        {
            Type argsType = handlerType.GetMethod("Invoke").GetParameters()[1].ParameterType;
            MethodInfo raise = typeof(Relay).GetMethod(nameof(Raise), BindingFlags.NonPublic | BindingFlags.Instance).MakeGenericMethod(argsType);
            return Delegate.CreateDelegate(handlerType, new Relay(action), raise);
        }
    }
}
