/*
 * Names under which the module's views are registered in the work item, such as the main tab view.
 */
namespace bribeLio.DesignCalculator.WallBracing.Constants
{
    public class SmartPartNames : bribeLio.DesignCalculator.WallBracing.Interface.Constants.SmartPartNames
    {
        public const string MainView = "WallBracingMainView";
        public const string WallLineSummaryReport = "WallLineSummaryReport";
        public const string PictureViewer = "PictureViewer";
    }
}
