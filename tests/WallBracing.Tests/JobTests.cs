/*
 * Drives the running module through its File, Report and Help commands: saving and reopening a
 * job, reading an older XML job file, the wall line summary and the About window. The main view's
 * presenter is replaced by a subclass whose file dialog returns a preset path. Modal message boxes
 * are answered by a timer started just before the call that shows them. Each job file gets a
 * unique temporary path and is deleted once the shell has closed.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using bribeLio.DesignCalculator.WallBracing;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Views.About;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingProblemEditor;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingSolutionViewer;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineSummaryReport;
using bribeLio.DesignCalculator.WallBracing.Views.WallBracingView;
using Microsoft.Practices.CompositeUI;
using Xunit;
using static WallBracing.Tests.ModuleTests;

namespace WallBracing.Tests
{
    /// <summary>The module's File, Report and Help commands.</summary>
    public class JobTests
    {
        /// <summary>The main view's presenter, with the file dialog answered by the test.</summary>
        public class AnsweredPresenter : WallBracingViewPresenter
        {
            /// <summary>
            /// An empty answer acts as a cancelled dialog. A path makes the presenter read or write
            /// that file.
            /// </summary>
            public string Answer = string.Empty;
            protected override string PromptForProblemFullyQualifiedFilePath() => Answer;
        }

        /// <summary>
        /// The stock presenter is removed first, so the work item holds one presenter of this type.
        /// The new presenter is then given the existing main view by its key.
        /// </summary>
        private static AnsweredPresenter Answering(WorkItem module)
        {
            module.Items.Remove(module.Items.FindByType<WallBracingViewPresenter>().Single());
            AnsweredPresenter presenter = module.Items.AddNew<AnsweredPresenter>();
            presenter.View = (IWallBracingView)module.Items["WallBracingMainView"];
            return presenter;
        }

        /// <summary>
        /// The GUID keeps paths from colliding. No file exists until a save writes one.
        /// </summary>
        private static string TempJob() => Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".d2");

        [Fact]
        public void SaveWritesTheJobAndItsTitleAndACancelledDialogWritesNothing()
        {
            string path = TempJob();
            WithModule((module, shell) =>
            {
                AnsweredPresenter presenter = Answering(module);
                // With an empty answer and no file opened yet, Save writes nothing.
                presenter.SaveProblemToFile(null, EventArgs.Empty);
                Assert.False(File.Exists(path));

                presenter.Answer = path;
                presenter.SaveProblemToFileAs(null, EventArgs.Empty);
                Assert.True(File.Exists(path));
                // After a save, the shell title is the program name, " - ", and the file name
                // without its folder.
                Assert.Equal("WSP/SPF Wall Bracing (IRC 2006) - " + Path.GetFileName(path), shell.Text);

                // a changed new job, "Save this job?" answered Yes, then the save dialog cancelled: the job stays
                presenter.CreateNewProblem(null, EventArgs.Empty);
                presenter.SetProblemChanged(null, null);
                presenter.Answer = string.Empty;
                FormClosingEventArgs closing = new FormClosingEventArgs(CloseReason.UserClosing, false);
                // The timer is started before FormClosing because the "Save this job?" box is
                // modal and blocks the call. The timer's ticks still run inside that box's message
                // loop.
                AnswerYes();
                presenter.FormClosing(null, closing);
                // Cancel is true because the save that followed Yes was cancelled, so the shell
                // must stay open.
                Assert.True(closing.Cancel);
                // The problem object is kept to show that a second New, answered Yes and then
                // cancelled, leaves the same instance under "Main Problem".
                object problem = module.Items["Main Problem"];
                // A new timer is needed because the previous one disposed itself after clicking.
                AnswerYes();
                presenter.CreateNewProblem(null, EventArgs.Empty);
                Assert.Same(problem, module.Items["Main Problem"]);
            });
            File.Delete(path);
        }

        /// <summary>Answers the next message box with its first button, Yes.</summary>
        private static void AnswerYes()
        {
            // Ticks every 100 ms on the UI thread. When a modal form is open, it disposes the
            // timer and clicks that form's accept button, so it answers once.
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += (sender, e) =>
            {
                Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal);
                if (box != null) { timer.Dispose(); box.AcceptButton.PerformClick(); }
            };
            timer.Start();
        }

        [Fact]
        public void ASavedJobOpensWithItsWallLinesSolutionsAndSelectedSolutions()
        {
            string path = TempJob();
            WithModule((module, shell) =>
            {
                AnsweredPresenter presenter = Answering(module);
                // The saved file then holds the two openings, the calculated solutions and a
                // selected solution.
                BindableWallLine wall = Calculate(module);
                presenter.Answer = path;
                presenter.SaveProblemToFile(null, EventArgs.Empty);
                // A new problem empties the openings and resets the title. This shows that the
                // values checked later come from the file.
                presenter.CreateNewProblem(null, EventArgs.Empty);
                WallBracingProblemEditor editor = (WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"];
                Assert.Empty(editor.ActiveWallLine.Openings);
                Assert.Equal("WSP/SPF Wall Bracing (IRC 2006)", shell.Text);

                presenter.PopulateFromFile(path);

                BindableWallLine opened = editor.ActiveWallLine;
                Assert.Equal(new[] { "6' 6\"", "12' 6\"" }, opened.Openings.Select(o => o.Distance));
                Assert.Equal(wall.Solutions.Count, opened.Solutions.Count);
                Assert.Equal(wall.SelectedSolution.Method.Key, opened.SelectedSolution.Method.Key);
                // Contains proves the selected solution is one of the reopened list's items. Same
                // proves the viewer shows that very list.
                Assert.Contains(opened.SelectedSolution, opened.Solutions);
                Assert.Same(opened.Solutions, ((WallBracingSolutionViewer)module.Items["_WallBracingSolutionViewer"]).BracingSolutions);
            });
            File.Delete(path);
        }

        [Fact]
        public void AnOlderXmlJobFileIsReadByTheLegacyReader()
        {
            string path = TempJob();
            // The older layout holds job details and walls as attributes, lengths as
            // feet-and-inches text with escaped inch marks, and settings in older words such as
            // "Running", "Center", "Interior" and "One Story".
            File.WriteAllText(path,
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><WallBracing><JobInformation JobName=\"Garage\" City=\"Ames\" County=\"Story\" State=\"IA\" Builder=\"Ann\" SDC=\"D0orWind110mph\"><Walls>" +
                "<Wall WallLineName=\"North\" TotalWallLength=\"30'\" WallHeight=\"8'\" MaxOpeningHeight=\"6' 8&quot;\" StoneMasonryVeneer=\"False\" " +
                "ContinuousSheathing=\"False\" WallLocation=\"Exterior\" ConditionStory=\"One Story\" AlternateBracingMethod=\"bribeLio Shear Brace\" " +
                "WallLineDimensions=\"Running\" CalculationDescription=\"Method 3\" DesignMethod=\"Method 3\">" +
                "<Opening Distance=\"5'\" Width=\"3'\"/><Opening Distance=\"8'\" Width=\"6'\"/></Wall>" +
                "<Wall WallLineName=\"East\" TotalWallLength=\"20' 6 1/2&quot;\" WallHeight=\"9'\" MaxOpeningHeight=\"6' 8&quot;\" StoneMasonryVeneer=\"True\" " +
                "ContinuousSheathing=\"False\" WallLocation=\"Interior\" ConditionStory=\"TopOfTwoStory\" AlternateBracingMethod=\"None\" " +
                "WallLineDimensions=\"Center\" CalculationDescription=\"\" DesignMethod=\"\"><Opening Distance=\"4'\" Width=\"2'\"/></Wall>" +
                "</Walls></JobInformation></WallBracing>");
            WithModule((module, shell) =>
            {
                module.Items.FindByType<WallBracingViewPresenter>().Single().PopulateFromFile(path);

                BindableWallBracingProblem problem = ((WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"]).WallBracingProblem;
                // The Builder attribute is read into Job.Customer, and the SDC text maps onto the
                // D0 category key.
                Assert.Equal("Ann", problem.Job.Customer);
                Assert.Equal(SeismicWindDesignCategoryKey.D0orWind_LT_110mph, problem.SeismicWindDesignCategory.Key);
                BindableWallLine north = problem.WallLines[0], east = problem.WallLines[1];
                // The bare "30'" is rewritten as "30' 0"". "Running" becomes LeftToRight, and
                // DesignMethod "Method 3" selects a Method3 solution.
                Assert.Equal("30' 0\"", north.Length);
                Assert.Equal(AlternateBracingKey.bribeLioShearBrace, north.AlternateBracing.Key);
                Assert.Equal(WallLineDimensionKey.LeftToRight, north.Dimension.Key);
                Assert.Equal(new[] { "5' 0\"", "8' 0\"" }, north.Openings.Select(o => o.Distance));
                Assert.Equal(BracingMethodKey.Method3, north.SelectedSolution.Method.Key);
                // The east wall covers the remaining mappings side by side: a fractional length,
                // 9' as NineFeet, Interior, the two-story condition, veneer True as Yes, and
                // "Center" as CenterOfOpenings.
                Assert.Equal(new object[] { "20' 6 1/2\"", WallHeightKey.NineFeet, WallLocationKey.InteriorWall, ConditionSlashStoryKey.TopOfTwoStory, BooleanYesOrNoKey.Yes, WallLineDimensionKey.CenterOfOpenings, "4' 0\"" },
                    new object[] { east.Length, east.Height.Key, east.Location.Key, east.ConditionSlashStory.Key, east.HasStoneSlashMasonryVeneer.Key, east.Dimension.Key, east.Openings.Single().Distance });
                // An empty DesignMethod leaves the line with no selected solution.
                Assert.Null(east.SelectedSolution);
            });
            File.Delete(path);
        }

        [Fact]
        public void TheWallLineSummaryShowsTheJobAndEachWallLineWithASelectedSolution()
        {
            WithModule((module, shell) =>
            {
                // Only the first line gets a selected solution. The single grid row therefore
                // shows that the added line, which has none, is left out.
                Calculate(module);
                ((WallBracingProblemEditorPresenter)module.Items.FindByType<WallBracingProblemEditorPresenter>().Single()).AddNewWallLine();
                ShellRunner.Click(shell, "MainMenu.Report.WallLineSummary");

                // The report opens as a separate form, found by the summary control it contains.
                Form window = Application.OpenForms.Cast<Form>().Single(f => f.Controls.OfType<WallLineSummaryReport>().Any());
                DataGridView grid = Find<DataGridView>(window, "dgvWallLineSummary");
                Assert.Equal(1, grid.Rows.Count);
                BracedWallLineSummary row = (BracedWallLineSummary)grid.Rows[0].DataBoundItem;
                // 16% matches the bracing-required figure that the solution viewer shows for this
                // wall. The seismic label shows the default category.
                Assert.Equal(new[] { "Wall Line", "30' 0\"", "Exterior Wall", "One Story", "16%" },
                    new[] { row.Name, row.Length, row.Location, row.ConditionStory, row.BracingRequired });
                Assert.Equal("C or Wind < 110 mph", Find<Label>(window, "lblseismic").Text);
                // The report form is closed before returning, so no extra form is open when the
                // shell closes.
                window.Close();
            });
        }

        [Fact]
        public void HelpAboutShowsTheAboutWindow()
        {
            WithModule((module, shell) =>
            {
                // Click finds the parent item by the id's prefix, "MainMenu.Help", and then clicks
                // its About entry.
                ShellRunner.Click(shell, "MainMenu.Help.About");
                AboutForm about = Application.OpenForms.OfType<AboutForm>().Single();
                Assert.Equal("WSP/SPF Wall Bracing (IRC 2006)", Find<Label>(about, "_ApplicationNameLabel").Text);
                about.Close();
            });
        }
    }
}
