/*
 * The base classes the views, presenters and modules stand on.
 */
using System;
using System.Collections.Generic;
using Microsoft.Practices.CompositeUI;

namespace bribeLio.DesignCalculator.Infrastructure.Interface
{
    /// <summary>
    /// A view's presenter. The work item that builds it is injected; the view sets itself.
    /// </summary>
    public abstract class Presenter<TView> : IDisposable
    {
        public TView View { get; set; }

        [ServiceDependency]
        public WorkItem WorkItem { get; set; }

        public virtual void OnViewReady() { }

        /// <summary>Takes the view out of the work item, and so out of its commands and topics.</summary>
        protected void CloseView()
        {
            WorkItem.SmartParts.Remove(View);
        }

        public void Dispose()
        {
            WorkItem?.Items.Remove(this);
        }
    }

    /// <summary>The controller of a module's work item.</summary>
    public abstract class WorkItemController
    {
        [ServiceDependency]
        public WorkItem WorkItem { get; set; }

        public virtual void Run() { }
    }

    /// <summary>A work item that builds its controller inside itself when it is built.</summary>
    public class ControlledWorkItem<TController> : WorkItem
    {
        public TController Controller { get; private set; }

        protected override void OnBuiltUp(string id)
        {
            base.OnBuiltUp(id);
            Controller = Items.AddNew<TController>();
        }
    }

    public class EventArgs<T> : System.EventArgs
    {
        public EventArgs(T data) { Data = data; }

        public T Data { get; }
    }
}

namespace bribeLio.DesignCalculator.Infrastructure.Interface.Constants
{
    public class CommandNames { }
    public class EntityNames { }
    public class EventTopicNames { }
    public class SmartPartNames { }
    public class UIExtensionSiteNames { }
    public class WorkspaceNames { }
}

namespace bribeLio.DesignCalculator.Infrastructure.Interface.ApplicationExceptions
{
    /// <summary>Thrown when a file is not in the program's own format.</summary>
    public class InvalidFileFormatException : Exception
    {
        public InvalidFileFormatException(string message, Exception innerException) : base(message, innerException) { }
    }
}

namespace bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities
{
    /// <summary>
    /// A key with its display text; SetValue fills the text from the key. Two values are equal
    /// when their keys are.
    /// </summary>
    [Serializable]
    public abstract class EnumValue<TKey>
    {
        private TKey _Key;
        protected string _Value;

        protected EnumValue() : this(default(TKey)) { }

        protected EnumValue(TKey key)
        {
            _Key = key;
            SetValue();
        }

        public TKey Key => _Key;

        public string Value => _Value;

        protected abstract void SetValue();

        public override bool Equals(object obj) => obj is EnumValue<TKey> other && EqualityComparer<TKey>.Default.Equals(_Key, other._Key);

        public override int GetHashCode() => _Key.GetHashCode();
    }
}
