/*
 * Command names that menu items fire and handlers bind to, adding to the shared wall-bracing set;
 * a menu item reaches its handler only when both use the same string.
 */
using bribeLio.DesignCalculator.WallBracing.Interface.Constants;

namespace bribeLio.DesignCalculator.WallBracing.Constants
{
    public class CommandNames : bribeLio.DesignCalculator.WallBracing.Interface.Constants.CommandNames
    {
        public const string ShowAbout = "ShowAbout";
        public const string ShowHelp = "ShowHelp";
        public const string ShowRegistrationHelp = "ShowRegistration";
        public const string ShowWallLineReport = "ShowWallLineReport";
        public const string ShowWallLineSummaryReport = "ShowWallLineSummaryReport";

        public const string CreateNewProblem = "CreateNewProblem";
        public const string OpenProblemFromFile = "OpenProblemFromFile";
        /// <summary>
        /// The constant name and its string value differ, so refer to the constant, not its text.
        /// </summary>
        public const string SaveProblemToFile = "SaveProblem";
        public const string SaveProblemToFileAs = "SaveProblemAs";
    }
}
