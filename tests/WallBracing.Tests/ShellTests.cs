/*
 * xUnit tests that start the WinForms shell through ShellRunner.Run, which takes a startup file
 * path or null and calls back with the root WorkItem and the shell form. They check what the shell
 * registers in the root's items, workspaces and UI sites, that a job file given at start is loaded
 * into the editor and named in the title, and that closing the form is published as an event that
 * a module's subscriber can cancel.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Library;
using bribeLio.DesignCalculator.WallBracing;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.Infrastructure.Shell;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.EventBroker;
using Microsoft.Practices.CompositeUI.WinForms;
using Xunit;

namespace WallBracing.Tests
{
    public class ShellTests
    {
        /// <summary>
        /// Records that it heard FormClosing and always cancels it, so the shell stays open while
        /// it is subscribed.
        /// </summary>
        public class ClosingVeto
        {
            public bool Heard;
            [EventSubscription("FormClosing")]
            public void OnClosing(object sender, FormClosingEventArgs e) { Heard = true; e.Cancel = true; }
        }

        [Fact]
        public void TheShellStartsWithItsMenuWorkspacesAndSitesAndFileExitClosesIt()
        {
            // Starts true so that the assertion after Run fails if the callback never runs.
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
                // After File > Exit the form must be disposed or hidden.
                stillOpen = !shell.IsDisposed && shell.Visible;
            });
            Assert.False(stillOpen);
        }

        [Fact]
        public void AJobFileGivenAtStartIsHandedToTheModuleAndOpened()
        {
            WallBracingProblem job = new WallBracingProblem(new Job("Ann", "Garage", "Ames", "Story", "IA"),
                new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.D0orWind_LT_110mph), new BuildingCode(BuildingCodeKey.IRC_2006), new WallLineCollection());
            job.WallLines.Add(new WallLine { Name = "South", Length = 6096, Height = 2438.4, MaxOpeningHeight = 2032, Openings = new WallOpeningCollection(),
                Location = new WallLocation(WallLocationKey.ExteriorWall), ConditionSlashStory = new ConditionSlashStory(ConditionSlashStoryKey.OneStory),
                AlternateBracing = new AlternateBracing(AlternateBracingKey.None), Dimension = new WallLineDimension(WallLineDimensionKey.CenterOfOpenings),
                SeismicWindDesignCategory = job.SeismicWindDesignCategory, BuildingCode = job.BuildingCode });
            // The title assertion below depends on this exact file name.
            string path = Path.Combine(Path.GetTempPath(), "garage.d2");
            new FileService().SaveFile(job, path);
            try
            {
                ShellRunner.Run(path, (root, shell) =>
                {
                    Assert.True((bool)root.Items["LoadingStartupFile"]);
                    Assert.Equal(path, root.Items["StartupFile"]);
                    Assert.Equal("WSP/SPF Wall Bracing (IRC 2006) - garage.d2", shell.Text);
                    // The editor is located by control name anywhere under the shell, not through
                    // the WorkItem.
                    BindableWallBracingProblem shown = ((IWallBracingProblemEditor)Find(shell, "_WallBracingProblemEditor")).WallBracingProblem;
                    Assert.Equal("Garage", shown.Job.Project);
                    Assert.Equal("20' 0\"", shown.WallLines.Single().Length);
                    shell.Close();
                });
            }
            finally { File.Delete(path); }
        }

        /// <summary>
        /// Searches all descendants, and Single throws unless exactly one control matches.
        /// </summary>
        private static Control Find(Control parent, string name) => parent.Controls.Find(name, true).Single();

        [Fact]
        public void ClosingPublishesFormClosingToModulesAndASubscriberCanCancelIt()
        {
            ShellRunner.Run(null, (root, shell) =>
            {
                // The subscriber goes in a child WorkItem to show that the event reaches modules
                // as well as the root.
                WorkItem module = root.WorkItems.AddNew<WorkItem>();
                ClosingVeto veto = module.Items.AddNew<ClosingVeto>();
                shell.Close();
                Assert.True(veto.Heard);
                // Still visible because the veto set Cancel.
                Assert.True(shell.Visible);
                // Without removing the veto the second Close would be cancelled too and the shell
                // would stay open.
                module.Items.Remove(veto);
                shell.Close();
            });
        }
    }
}
