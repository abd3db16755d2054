using System;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Shell;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.WinForms;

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
