using System;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Interface;
using bribeLio.DesignCalculator.Infrastructure.Shell;
using bribeLio.DesignCalculator.WallBracing;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.WinForms;

// Windows Forms runs one program at a time here: the tests run one after another.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace WallBracing.Tests
{
    /// <summary>
    /// Starts the program behind the licence check, as RunApplication does (the file to open, the
    /// splash screen, Run), calls the test once the shell is idle, and returns when the shell has
    /// closed. The test must close the shell.
    /// </summary>
    internal static class ShellRunner
    {
        private static readonly Type ApplicationType = typeof(ShellForm).Assembly.GetType("bribeLio.DesignCalculator.Infrastructure.Shell.ShellApplication");

        public static void Run(string fileToOpen, Action<WorkItem, ShellForm> whileShown)
        {
            var app = (FormShellApplication<WorkItem, ShellForm>)Activator.CreateInstance(ApplicationType, true);
            if (fileToOpen != null)
                Call(app, "SetFileToOpen", fileToOpen);
            Call(app, "showSplashScreen");
            Exception failure = null;
            EventHandler idle = null;
            idle = (sender, e) =>
            {
                // Mono also goes idle while it builds the shell, before the message loop runs it;
                // the program is ready once the module's main view has made its first problem.
                if (app.Shell == null || !app.Shell.Visible || !app.RootWorkItem.WorkItems.FindByType<ControlledWorkItem<ModuleController>>()
                    .Any(module => module.Items["Main Problem"] != null))
                    return;
                Application.Idle -= idle;
                try { whileShown(app.RootWorkItem, app.Shell); }
                catch (Exception ex) { failure = ex; app.Shell.Dispose(); }
            };
            Application.Idle += idle;
            app.Run();
            if (failure != null)
                ExceptionDispatchInfo.Capture(failure).Throw();
        }

        private static void Call(object app, string method, params object[] arguments) =>
            ApplicationType.GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(app, arguments);

        /// <summary>Clicks a menu item of the main menu, named by its id, such as MainMenu.File.Exit.</summary>
        public static void Click(ShellForm shell, string menuItemId)
        {
            string parentId = menuItemId.Substring(0, menuItemId.LastIndexOf('.'));
            ((ToolStripMenuItem)shell.MainMenu.Items[parentId]).DropDownItems[menuItemId].PerformClick();
        }
    }
}
