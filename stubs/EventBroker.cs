// Stand-in for Microsoft.Practices.CompositeUI.EventBroker (the composite UI framework's event
// broker), written from this project's callers only. Topics are strings; delivery is synchronous on
// the publisher's thread, so a subscriber's change to the arguments reaches the publisher.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Microsoft.Practices.CompositeUI.Commands;

namespace Microsoft.Practices.CompositeUI.EventBroker
{
    public enum PublicationScope { Global, WorkItem }

    public enum ThreadOption { Publisher, UserInterface }

    [AttributeUsage(AttributeTargets.Event, AllowMultiple = true)]
    public class EventPublicationAttribute : Attribute
    {
        public EventPublicationAttribute(string topic, PublicationScope scope) { Topic = topic; Scope = scope; }
        public string Topic { get; }
        public PublicationScope Scope { get; }
    }

    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public class EventSubscriptionAttribute : Attribute
    {
        public EventSubscriptionAttribute(string topic) : this(topic, ThreadOption.Publisher) { }
        public EventSubscriptionAttribute(string topic, ThreadOption threadOption) { Topic = topic; }
        public string Topic { get; }
    }

    internal sealed class EventBrokerService
    {
        private sealed class Subscription
        {
            public string Topic;
            public WorkItem WorkItem;
            public object Target;
            public MethodInfo Method;
        }

        private readonly List<Subscription> _subscriptions = new List<Subscription>();

        private void Fire(string topic, PublicationScope scope, WorkItem publisher, object sender, object e)
        {
            foreach (Subscription s in _subscriptions.Where(s => s.Topic == topic).ToList())
            {
                bool inScope = scope == PublicationScope.Global || s.WorkItem == publisher;
                if (inScope && _subscriptions.Contains(s))
                    s.Method.Invoke(s.Target, new[] { sender, e });
            }
        }

        /// <summary>
        /// Every publication gets the broker's handler, subscribers or not; every subscription
        /// joins its topic. Both are undone when the object leaves the work item.
        /// </summary>
        public static void Wire(WorkItem workItem, object item)
        {
            EventBrokerService broker = workItem.Broker;
            const BindingFlags members = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;
            foreach (EventInfo eventInfo in item.GetType().GetEvents(members))
                foreach (EventPublicationAttribute publication in eventInfo.GetCustomAttributes<EventPublicationAttribute>(true))
                {
                    Delegate handler = Relay.For(eventInfo.EventHandlerType,
                        (sender, e) => broker.Fire(publication.Topic, publication.Scope, workItem, sender, e));
                    eventInfo.AddEventHandler(item, handler);
                    workItem.OnTeardown(item, () => eventInfo.RemoveEventHandler(item, handler));
                }
            foreach (MethodInfo method in item.GetType().GetMethods(members))
                foreach (EventSubscriptionAttribute subscription in method.GetCustomAttributes<EventSubscriptionAttribute>(true))
                {
                    Subscription s = new Subscription { Topic = subscription.Topic, WorkItem = workItem, Target = item, Method = method };
                    broker._subscriptions.Add(s);
                    workItem.OnTeardown(item, () => broker._subscriptions.Remove(s));
                }
        }
    }
}
