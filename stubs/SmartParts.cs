// Stand-in for Microsoft.Practices.CompositeUI.SmartParts and .WinForms (the composite UI
// framework's views, workspaces and Windows Forms application), written from this project's
// callers only.
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Microsoft.Practices.CompositeUI.SmartParts;

namespace Microsoft.Practices.CompositeUI.SmartParts
{
    [AttributeUsage(AttributeTargets.Class)]
    public class SmartPartAttribute : Attribute { }

    public interface ISmartPartInfo { }

    /// <summary>A place where views are shown.</summary>
    public interface IWorkspace
    {
        void Show(object smartPart);
        void Show(object smartPart, ISmartPartInfo smartPartInfo);
    }
}

namespace Microsoft.Practices.CompositeUI.WinForms
{
    /// <summary>Shows each view on a tab of its own, filling the tab.</summary>
    public class TabWorkspace : TabControl, IWorkspace
    {
        public void Show(object smartPart) => Show(smartPart, null);

        public void Show(object smartPart, ISmartPartInfo smartPartInfo)
        {
            Control view = (Control)smartPart;
            TabPage page = new TabPage(view.Text);
            view.Dock = DockStyle.Fill;
            page.Controls.Add(view);
            TabPages.Add(page);
            SelectedTab = page;
        }
    }

    public class WindowSmartPartInfo : ISmartPartInfo
    {
        public string Title { get; set; }
        public Icon Icon { get; set; }
        public bool MaximizeBox { get; set; } = true;
        public bool MinimizeBox { get; set; } = true;
        public bool ControlBox { get; set; } = true;
        public Point Location { get; set; }
    }

    /// <summary>Shows each view in a window of its own, owned by the given window, not modal.</summary>
    public class WindowWorkspace : IWorkspace
    {
        private readonly IWin32Window _owner;

        public WindowWorkspace(IWin32Window owner) { _owner = owner; }

        public void Show(object smartPart) => Show(smartPart, new WindowSmartPartInfo());

        public void Show(object smartPart, ISmartPartInfo smartPartInfo)
        {
            Control view = (Control)smartPart;
            WindowSmartPartInfo info = smartPartInfo as WindowSmartPartInfo ?? new WindowSmartPartInfo();
            Form window = new Form
            {
                Text = info.Title,
                MaximizeBox = info.MaximizeBox,
                MinimizeBox = info.MinimizeBox,
                ControlBox = info.ControlBox,
                StartPosition = FormStartPosition.Manual,
                Location = info.Location,
                ClientSize = view.Size,
            };
            if (info.Icon != null) window.Icon = info.Icon;
            view.Dock = DockStyle.Fill;
            window.Controls.Add(view);
            window.Show(_owner);
        }
    }

    /// <summary>
    /// The application: Run builds the root work item and its services, the shell, then loads the
    /// modules listed in ProfileCatalog.xml beside the program and runs the shell's message loop.
    /// An exception that escapes an event handler ends the loop and is thrown from Run.
    /// </summary>
    public abstract class FormShellApplication<TWorkItem, TShell>
        where TWorkItem : WorkItem, new()
        where TShell : Form
    {
        public TWorkItem RootWorkItem { get; private set; }
        public TShell Shell { get; private set; }

        public void Run()
        {
            RootWorkItem = new TWorkItem();
            AddServices();
            Shell = RootWorkItem.Items.AddNew<TShell>();
            AfterShellCreated();
            LoadModules();

            Exception failure = null;
            System.Threading.ThreadExceptionEventHandler onFailure = (sender, e) => { failure = e.Exception; Application.ExitThread(); };
            Application.ThreadException += onFailure;
            try { Application.Run(Shell); }
            finally { Application.ThreadException -= onFailure; }
            if (failure != null)
                System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw();
        }

        protected virtual void AddServices() { }

        protected virtual void AfterShellCreated() { }

        private void LoadModules()
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            XmlDocument catalog = new XmlDocument();
            catalog.Load(Path.Combine(folder, "ProfileCatalog.xml"));
            foreach (XmlElement module in catalog.GetElementsByTagName("ModuleInfo"))
            {
                System.Reflection.Assembly assembly = System.Reflection.Assembly.LoadFrom(Path.Combine(folder, module.GetAttribute("AssemblyFile")));
                foreach (Type type in assembly.GetTypes().Where(t => typeof(ModuleInit).IsAssignableFrom(t) && !t.IsAbstract))
                    ((ModuleInit)Builder.BuildUp(RootWorkItem, type, null, null, true)).Load();
            }
        }
    }
}
