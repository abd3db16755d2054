/*
 * Identifiers for the menu entries the module adds under File, Report and Help, on top of the
 * shared set.
 */
namespace bribeLio.DesignCalculator.WallBracing.Constants
{
    public class UIExtensionSiteNames : bribeLio.DesignCalculator.WallBracing.Interface.Constants.UIExtensionSiteNames
    {
        /// <summary>
        /// ModuleController builds its menus with these same strings written as literals, so
        /// changing a value here does not move a menu; both places must be changed together.
        /// </summary>
        public const string MainMenu_File_New = "MainMenu.File.New";
        public const string MainMenu_File_Open = "MainMenu.File.Open";
        public const string MainMenu_File_Save = "MainMenu.File.Save";
        public const string MainMenu_File_SaveAs = "MainMenu.File.SaveAs";
        



        public const string MainMenu_Help = "MainMenu.Help";
        public const string MainMenu_Help_About = "MainMenu.Help.About";
        public const string MainMenu_Help_Help = "MainMenu.Help.Help";
        public const string MainMenu_Help_Registration = "MainMenu.Help.Resistration";

        public const string MainMenu_Report = "MainMenu.Report";
        public const string MainMenu_Report_WallLine = "MainMenu.Report.WallLine";
        public const string MainMenu_Report_WallLineSummary = "MainMenu.Report.WallLineSummary";
    }
}
