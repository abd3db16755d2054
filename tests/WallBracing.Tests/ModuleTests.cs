/*
 * Tests the module as the shell loads it: its views and menus, length formatting, adding, removing
 * and renaming wall lines, calculating and browsing solutions, panel drawing, bracing layouts, the
 * picture viewer and the condition list. WithModule runs each test inside a started shell and
 * passes in the module's work item and the shell form. Views and the model are reached by work
 * item keys such as "_WallBracingProblemEditor" and "Main Problem". Protected handlers are called
 * by reflection to stand in for painting and validation.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Shell;
using bribeLio.DesignCalculator.WallBracing;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingProblemEditor;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingSolutionViewer;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineView;
using bribeLio.DesignCalculator.WallBracing.Views.WallBracingView;
using bribeLio.DesignCalculator.Infrastructure.Interface;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.WinForms;
using Xunit;

namespace WallBracing.Tests
{
    /// <summary>The wall bracing module as the shell loads it from ProfileCatalog.xml.</summary>
    public class ModuleTests
    {
        /// <summary>
        /// The test runs on the UI thread once the shell is shown and the module has its first
        /// problem. If the test throws, ShellRunner rethrows the exception after the shell has
        /// gone.
        /// </summary>
        internal static void WithModule(Action<WorkItem, ShellForm> test) => ShellRunner.Run(null, (root, shell) =>
        {
            WorkItem module = root.WorkItems.FindByType<ControlledWorkItem<ModuleController>>().Single();
            test(module, shell);
            // closes without the save prompt: the main view's presenter leaves the work item
            foreach (WallBracingViewPresenter presenter in module.Items.FindByType<WallBracingViewPresenter>())
                module.Items.Remove(presenter);
            shell.Close();
        });

        /// <summary>
        /// Searches all nested controls by name. Single fails on a missing or repeated name, and
        /// the cast fails on a wrong type.
        /// </summary>
        internal static T Find<T>(Control parent, string name) where T : Control => (T)parent.Controls.Find(name, true).Single();

        /// <summary>Puts two openings in the active wall line and asks for its solutions.</summary>
        internal static BindableWallLine Calculate(WorkItem module)
        {
            BindableWallLine wall = ((WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"]).ActiveWallLine;
            // A 3' opening is placed at 6' 6" and a 6' opening at 12' 6", both given as
            // feet-and-inches text.
            wall.Openings.Add(new BindableWallOpening { Distance = "6' 6\"", Length = "3'", Dimension = wall.Dimension });
            wall.Openings.Add(new BindableWallOpening { Distance = "12' 6\"", Length = "6'", Dimension = wall.Dimension });
            // Pressing Analyze takes the same path as the user and fills the wall's Solutions.
            Find<Button>((Control)module.Items["_WallBracingSolutionViewer"], "btnAnalyze").PerformClick();
            return wall;
        }

        [Fact]
        public void TheShellShowsTheWallBracingViewAndTheModulesMenus()
        {
            WithModule((module, shell) =>
            {
                WallBracingView view = (WallBracingView)module.Items["WallBracingMainView"];
                // The main view is the first control of the selected tab, so it is the one on
                // display.
                Assert.Same(view, ((TabControl)module.Workspaces["MainTabWorkspace"]).SelectedTab.Controls[0]);
                Assert.IsType<WallBracingProblemEditor>(module.Items["_WallBracingProblemEditor"]);
                Assert.IsType<WallBracingSolutionViewer>(module.Items["_WallBracingSolutionViewer"]);
                // New, Open, an unnamed separator, Save and SaveAs come before the shell's Exit.
                // Report and Help follow File at the top level.
                Assert.Equal(new[] { "MainMenu.File.New", "MainMenu.File.Open", "", "MainMenu.File.Save", "MainMenu.File.SaveAs", "MainMenu.File.Exit" },
                    ((ToolStripMenuItem)shell.MainMenu.Items["MainMenu.File"]).DropDownItems.Cast<ToolStripItem>().Select(i => i.Name));
                Assert.Equal(new[] { "MainMenu.File", "MainMenu.Report", "MainMenu.Help" }, shell.MainMenu.Items.Cast<ToolStripItem>().Select(i => i.Name));
                Assert.Equal(3, ((ToolStripMenuItem)shell.MainMenu.Items["MainMenu.Help"]).DropDownItems.Count);
            });
        }

        [Fact]
        public void LengthsAreFormattedCappedAndRefused()
        {
            WithModule((module, shell) =>
            {
                WallBracingProblemEditorPresenter editor = module.Items.FindByType<WallBracingProblemEditorPresenter>().Single();
                // "30'6" gains its inch mark and space. "81'" is capped at 80' 0". An opening
                // height of 9' is capped at the 8' wall height. "80"" is 80 in, written as 6' 8".
                Assert.Equal("30' 6\"", editor.GetWallLengthFormattedFeet("30'6"));
                Assert.Equal("80' 0\"", editor.GetWallLengthFormattedFeet("81'"));
                Assert.Equal("8' 0\"", editor.GetMaxWallOpeningHeightFormattedFeet("9'", "8'"));
                Assert.Equal("6' 8\"", editor.GetMaxWallOpeningHeightFormattedFeet("80\"", "8'"));
                Assert.False(editor.CanParse("thirty feet"));
            });
        }

        [Fact]
        public void WallLinesAreAddedAndRemovedAndOneAlwaysStays()
        {
            WithModule((module, shell) =>
            {
                WallBracingProblemEditor view = (WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"];
                WallBracingProblemEditorPresenter editor = module.Items.FindByType<WallBracingProblemEditorPresenter>().Single();
                // The category is pushed into the model with UpdateProblem before any line is
                // added or removed.
                view.WallBracingProblem.SeismicWindDesignCategory = new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.D2orWind_LT_110mph);
                editor.UpdateProblem(view.WallBracingProblem);

                editor.AddNewWallLine();
                Assert.Equal(2, view.WallBracingProblem.WallLines.Count);
                Assert.Same(view.WallBracingProblem.WallLines[1], view.ActiveWallLine);

                // The first call removes the new active line. The second asks to remove the only
                // line left, yet one line remains.
                editor.RemoveWallLine(view.ActiveWallLine);
                editor.RemoveWallLine(view.ActiveWallLine);
                Assert.Single(view.WallBracingProblem.WallLines);
                // The remaining model line carries the D2 category set on the problem.
                WallLine fresh = module.Items.Get<WallBracingProblem>("Main Problem").WallLines.Single();
                Assert.Equal(SeismicWindDesignCategoryKey.D2orWind_LT_110mph, fresh.SeismicWindDesignCategory.Key);
            });
        }

        [Fact]
        public void ARenamedWallLineStaysTheActiveLine()
        {
            WithModule((module, shell) =>
            {
                WallBracingProblemEditor view = (WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"];
                module.Items.FindByType<WallBracingProblemEditorPresenter>().Single().AddNewWallLine();
                BindableWallLine wall = view.ActiveWallLine;
                // OnValidated is called by reflection to raise Validated, as leaving the field
                // would. This is what copies the name into the model's second line.
                TextBox name = Find<TextBox>(view, "txtName");
                name.Text = "Front";
                typeof(Control).GetMethod("OnValidated", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(name, new object[] { EventArgs.Empty });
                Assert.Equal("Front", module.Items.Get<WallBracingProblem>("Main Problem").WallLines[1].Name);
                Assert.Same(wall, view.ActiveWallLine);
            });
        }

        [Fact]
        public void ShowAllAvailableMethodsCalculatesTheActiveWallLineAndDrawsTheSelectedSolution()
        {
            WithModule((module, shell) =>
            {
                WallBracingSolutionViewer viewer = (WallBracingSolutionViewer)module.Items["_WallBracingSolutionViewer"];
                BindableWallLine wall = Calculate(module);

                // The viewer shows the wall's own Solutions list. Its label reads 16%, and its
                // cursor counts five solutions.
                Assert.NotNull(wall.Solutions);
                Assert.Same(wall.Solutions, viewer.BracingSolutions);
                Assert.Equal("16%", Find<Label>(viewer, "lblBracedWallRequired").Text);
                Assert.Equal("1 of 5", Find<TextBox>(viewer, "SolutionCursorTextBox").Text);
                // Stepping to the next solution changes the selection. The model's first line then
                // holds that same solution object.
                Find<Button>(viewer, "NextMethodSolutionButton").PerformClick();
                Assert.Equal("2 of 5", Find<TextBox>(viewer, "SolutionCursorTextBox").Text);
                Assert.Same(wall.SelectedSolution, module.Items.Get<WallBracingProblem>("Main Problem").WallLines[0].SelectedSolution);

                // a panel made bigger after its first paint draws its wall centred: left edge x 11 and right edge x 987 at mid-wall y 177
                WallLinePanel panel = Find<WallLinePanel>(viewer, "_WallLinePanel");
                // Calls the protected OnPaint by reflection into a 1000 by 400 bitmap, so pixels
                // can be read without showing the panel.
                Bitmap Paint()
                {
                    Bitmap picture = new Bitmap(1000, 400);
                    using (Graphics graphics = Graphics.FromImage(picture))
                        typeof(Control).GetMethod("OnPaint", BindingFlags.NonPublic | BindingFlags.Instance)
                            .Invoke(panel, new object[] { new PaintEventArgs(graphics, new Rectangle(0, 0, 1000, 400)) });
                    return picture;
                }
                // The first paint runs at the panel's old size and its picture is discarded. The
                // second paint runs after the resize.
                Paint().Dispose();
                panel.Size = new Size(1000, 400);
                using (Bitmap picture = Paint())
                    Assert.Equal(new[] { Color.Black.ToArgb(), Color.Black.ToArgb() }, new[] { picture.GetPixel(11, 177).ToArgb(), picture.GetPixel(987, 177).ToArgb() });

                WallBracingProblemEditor editor = (WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"];
                // Refresh with index 0 makes the first wall line active, so the openings grid
                // lists its two openings.
                editor.Refresh(editor.WallBracingProblem, 0);
                // Deleting the first grid row removes the 6' 6" opening from the line, leaving
                // only 12' 6".
                Find<DataGridView>(editor, "grdOpenings").Rows.RemoveAt(0);
                Assert.Equal("12' 6\"", editor.ActiveWallLine.Openings.Single().Distance);
            });
        }

        [Fact]
        public void ShiftedLayoutsReachTheMiddleOfALongWallAndStepByTheMethodsPanel()
        {
            WithModule((module, shell) =>
            {
                BindableWallLine wall = ((WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"]).ActiveWallLine;
                // A 50' wall is 600 in long, and Analyze recalculates with that length.
                wall.Length = "50'";
                Find<Button>((Control)module.Items["_WallBracingSolutionViewer"], "btnAnalyze").PerformClick();

                // panels as start+length in inches, one layout per solution of the method
                string Layouts(BracingMethodKey key) => string.Join(" | ", wall.Solutions.Cast<WallBracingSolution>().Where(s => s.Method.Key == key)
                    .Select(s => string.Join(",", s.BracedWallLine.Bracings.Cast<Bracing>().Select(b => Math.Round(b.Distance / 25.4) + "+" + Math.Round(b.Length / 25.4)))));
                // Distances and lengths are millimetres divided by 25.4 and rounded, so a 2438.4
                // mm panel reads 96. Method 2 only has to include one layout with 8' panels at 144
                // and 456 in. Method 1's six layouts must match exactly and in order.
                Assert.Contains("144+96,456+96", Layouts(BracingMethodKey.Method2));
                // Method 1 steps by its 55.4" panel (8' / tan 60 degrees)
                Assert.Equal("0+56,224+56,488+56 | 56+56,320+56,544+56 | 56+56,320+56,488+56 | 112+56,376+56,544+56 | 112+56,376+56,488+56 | 0+56,224+56,320+56,544+56",
                    Layouts(BracingMethodKey.Method1));
            });
        }

        [Fact]
        public void APictureLinkOpensThePictureViewer()
        {
            WithModule((module, shell) =>
            {
                WallBracingProblemEditorPresenter editor = module.Items.FindByType<WallBracingProblemEditorPresenter>().Single();
                // Asking for one alternate bracing's picture opens a form named "PictureViewer"
                // with an image in its picture box. That form is closed before the shell closes.
                editor.ShowImage(new AlternateBracing(AlternateBracingKey.IRC_AlternateBracedWallPanels));
                Form viewer = Application.OpenForms.Cast<Form>().Single(f => f.Name == "PictureViewer");
                Assert.NotNull(Find<PictureBox>(viewer, "_Picture").Image);
                viewer.Close();
            });
        }

        [Fact]
        public void ACategoryOffersTheConditionsItAllows()
        {
            WithModule((module, shell) =>
            {
                WallBracingProblemEditor view = (WallBracingProblemEditor)module.Items["_WallBracingProblemEditor"];
                WallBracingProblemEditorPresenter editor = module.Items.FindByType<WallBracingProblemEditorPresenter>().Single();
                ComboBox conditions = Find<ComboBox>(view, "cboCondition");

                // The condition combo box is refilled for each category: D2 includes cripple
                // walls, and C leaves them out.
                editor.PopulateConditionSlashStoryDatasource(new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.D2orWind_LT_110mph));
                Assert.Contains(conditions.Items.Cast<ConditionSlashStory>(), c => c.Key == ConditionSlashStoryKey.CrippleWalls);
                editor.PopulateConditionSlashStoryDatasource(new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.CorWind_LT_110mph));
                Assert.DoesNotContain(conditions.Items.Cast<ConditionSlashStory>(), c => c.Key == ConditionSlashStoryKey.CrippleWalls);
            });
        }
    }
}
