/*
 * Unit tests for shared services, run without the shell. They cover three areas: length text
 * converted between feet-and-inches, decimal inches, feet and millimetres; a file that is not a
 * job file being refused on open; and menu items placed by dotted id into a CompositeUI menu site.
 * For the menu, both a click and a shortcut key must reach the same named command handler.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Interface.ApplicationExceptions;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using bribeLio.DesignCalculator.Infrastructure.Library;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.Commands;
using Xunit;

namespace WallBracing.Tests
{
    public class UnitOfMeasureTests
    {
        private readonly UnitOfMeasureService _uom = new UnitOfMeasureService();

        /// <summary>
        /// Each expected value is inches times 25.4. For example, 30' 6 1/2" is 366.5 in, giving
        /// 9309.1. A bare "12.5" is read as feet, which is 150 in, giving 3810.
        /// </summary>
        [Theory]
        [InlineData("30' 6 1/2\"", "9309.1")]
        [InlineData("30'6", "9296.4")]
        [InlineData("8'", "2438.4")]
        [InlineData("6 1/2\"", "165.1")]
        [InlineData("1/2\"", "12.7")]
        [InlineData("12.5", "3810")]
        public void FeetAndInchesTextBecomesMillimetres(string text, string millimetres)
        {
            Assert.True(_uom.CanParseFractionalFeet(text));
            Assert.Equal(millimetres, _uom.Convert(text, UOM.FeetInches, UOM.Millimeter));
        }

        /// <summary>
        /// Output is rounded to the nearest sixteenth of an inch. 1.5875 mm is exactly 1/16". 304.7
        /// mm is 11.996 in, which rounds to 12" and carries into "1' 0"". Lengths under a foot
        /// still show "0'".
        /// </summary>
        [Theory]
        [InlineData("9309.1", "30' 6 1/2\"")]
        [InlineData("2438.4", "8' 0\"")]
        [InlineData("12.7", "0' 1/2\"")]
        [InlineData("1.5875", "0' 1/16\"")]
        [InlineData("304.7", "1' 0\"")]
        public void MillimetresAreWrittenAsFeetAndInchesToTheSixteenth(string millimetres, string text)
        {
            Assert.Equal(text, _uom.Convert(millimetres, UOM.Millimeters, UOM.FractionalFeet));
        }

        [Fact]
        public void NumbersConvertBetweenMillimetresInchesAndFeet()
        {
            // 2438.4 mm is 96 in, which is 8 ft. 30 in is 2.5 ft, and 4 ft is 1219.2 mm. The text
            // "80' 0"" is 960 in. Whole results have no decimal point.
            Assert.Equal("96", _uom.Convert("2438.4", UOM.Millimeter, UOM.Inch));
            Assert.Equal("8", _uom.Convert("2438.4", UOM.Millimeter, UOM.Feet));
            Assert.Equal("2.5", _uom.Convert("30", UOM.DecimalInch, UOM.DecimalFeet));
            Assert.Equal("1219.2", _uom.Convert("4", UOM.Feet, UOM.Millimeter));
            Assert.Equal("960", _uom.Convert("80' 0\"", UOM.IMPERIALFEET, UOM.IMPERIALINCH));
        }

        /// <summary>
        /// The empty string, a word, a length with two foot marks and a negative number are each
        /// refused twice: by the parse check, and by Convert, which throws FormatException.
        /// </summary>
        [Theory]
        [InlineData("")]
        [InlineData("thirty")]
        [InlineData("30' 6' 2\"")]
        [InlineData("-3")]
        public void TextThatIsNoLengthIsRefused(string text)
        {
            Assert.False(_uom.CanParseFractionalFeet(text));
            Assert.Throws<FormatException>(() => _uom.Convert(text, UOM.IMPERIALFEET, UOM.IMPERIALINCH));
        }
    }

    public class FileServiceTests
    {
        [Fact]
        public void AFileThatIsNoJobFileRaisesInvalidFileFormat()
        {
            // The temporary file is overwritten with well-formed XML whose root is Job. The
            // refusal therefore comes from the content, not from a missing file. The finally block
            // removes the file either way.
            string path = Path.GetTempFileName();
            File.WriteAllText(path, "<?xml version=\"1.0\"?><Job/>");
            try
            {
                Assert.Throws<InvalidFileFormatException>(() => new FileService().OpenFile<object>(path));
            }
            finally { File.Delete(path); }
        }
    }

    public class MenuBarServiceTests
    {
        /// <summary>
        /// Runs counts the calls. The attribute ties OnDoIt to the command "DoIt". The instance is
        /// created through a work item's Items.AddNew so that the handler can be wired.
        /// </summary>
        public class Handler
        {
            public int Runs;
            [CommandHandler("DoIt")]
            public void OnDoIt(object sender, EventArgs e) => Runs++;
        }

        [Fact]
        public void ItemsGoBeforeAndAfterTheNamedItemsAndAClickRunsTheCommand()
        {
            MenuStrip menu = new MenuStrip();
            ToolStripMenuItem file = new ToolStripMenuItem("File") { Name = "MainMenu.File" };
            file.DropDownItems.Add(new ToolStripMenuItem("Exit") { Name = "MainMenu.File.Exit" });
            menu.Items.Add(file);
            // The strip is the "MainMenu" site of the root work item. The handler and the added
            // items belong to a child work item, so the items must land in the root's site and
            // still fire the child's command.
            WorkItem root = new WorkItem();
            root.UIExtensionSites.RegisterSite("MainMenu", menu);
            WorkItem module = root.WorkItems.AddNew<WorkItem>();
            Handler handler = module.Items.AddNew<Handler>();
            MenuBarService service = new MenuBarService();

            service.AddMenuItem(new MenuItemInfo("MainMenu.File.New", "New", "MainMenu.File", "DoIt") { BeforeItem = "MainMenu.File.Exit" }, module);
            service.AddMenuItem(new MenuItemInfo("MainMenu.File.Save", "Save", "MainMenu.File", "DoIt") { AfterItem = "MainMenu.File.New", SeparatorBefore = true, ShortcutKey = Shortcut.CtrlS }, module);
            service.AddParentMenuItem(new ParentMenuItemInfo("MainMenu.Help", "Help", "MainMenu"), module);

            // SeparatorBefore adds an unnamed separator between New and Save. New went in before
            // Exit, and Save went in after New.
            Assert.Equal(new[] { "MainMenu.File.New", "", "MainMenu.File.Save", "MainMenu.File.Exit" },
                file.DropDownItems.Cast<ToolStripItem>().Select(i => i.Name));
            Assert.Equal("MainMenu.Help", menu.Items[1].Name);
            ToolStripMenuItem save = (ToolStripMenuItem)file.DropDownItems[2];
            Assert.Equal(Keys.Control | Keys.S, save.ShortcutKeys);
            save.PerformClick();
            Assert.Equal(1, handler.Runs);
            // The second run goes through keyboard handling. Reading form.Handle creates the
            // window, and the protected ProcessCmdKey gets Ctrl+S by reflection. A true result
            // means the shortcut was consumed, and the count reaches 2.
            using (Form form = new Form())
            {
                form.Controls.Add(menu);
                object[] key = { Message.Create(form.Handle, 0x100, IntPtr.Zero, IntPtr.Zero), Keys.Control | Keys.S };
                Assert.True((bool)typeof(Form).GetMethod("ProcessCmdKey", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, key));
            }
            Assert.Equal(2, handler.Runs);
        }
    }
}
