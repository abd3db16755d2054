using System;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Shell;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.EventBroker;
using Microsoft.Practices.CompositeUI.WinForms;
using Xunit;

namespace WallBracing.Tests
{
    public class ShellTests
    {
        public class ClosingVeto
        {
            public bool Heard;
            [EventSubscription("FormClosing")]
            public void OnClosing(object sender, FormClosingEventArgs e) { Heard = true; e.Cancel = true; }
        }

        [Fact]
        public void TheShellStartsWithItsMenuWorkspacesAndSitesAndFileExitClosesIt()
        {
            bool stillOpen = true;
            ShellRunner.Run(null, (root, shell) =>
            {
                Assert.Same(shell, root.Items["Shell"]);
                Assert.False((bool)root.Items["LoadingStartupFile"]);
                Assert.Null(root.Items["StartupFile"]);
                Assert.IsType<TabWorkspace>(root.Workspaces["MainTabWorkspace"]);
                Assert.IsType<WindowWorkspace>(root.Workspaces["ReportViewer"]);
                Assert.IsType<WindowSmartPartInfo>(root.Items["ReportViewerInfo"]);
                Assert.Same(shell.MainMenu, root.UIExtensionSites["MainMenu"]);
                Assert.Equal("WSP/SPF Wall Bracing (IRC 2006)", shell.Text);
                ShellRunner.Click(shell, "MainMenu.File.Exit");
                stillOpen = shell.Visible;
            });
            Assert.False(stillOpen);
        }

        [Fact]
        public void AFileGivenAtStartIsHandedToTheModules()
        {
            ShellRunner.Run("/tmp/job.d2", (root, shell) =>
            {
                Assert.True((bool)root.Items["LoadingStartupFile"]);
                Assert.Equal("/tmp/job.d2", root.Items["StartupFile"]);
                shell.Close();
            });
        }

        [Fact]
        public void ClosingPublishesFormClosingToModulesAndASubscriberCanCancelIt()
        {
            ShellRunner.Run(null, (root, shell) =>
            {
                WorkItem module = root.WorkItems.AddNew<WorkItem>();
                ClosingVeto veto = module.Items.AddNew<ClosingVeto>();
                shell.Close();
                Assert.True(veto.Heard);
                Assert.True(shell.Visible);
                module.Items.Remove(veto);
                shell.Close();
            });
        }
    }
}
