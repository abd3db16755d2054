/*
 * Topic strings for the module's events; a publisher and a subscriber connect only when their
 * topic strings match character for character.
 */
namespace bribeLio.DesignCalculator.WallBracing.Constants
{
    public class EventTopicNames : bribeLio.DesignCalculator.WallBracing.Interface.Constants.EventTopicNames
    {
        public const string SolutionChanged = "topic://WallBraing/SolutionChanged";
        public const string SelectedWallLineChanged = "topic://WallBracing/SelectedWallLineChanged";
        public const string ShowPicture = "topic//WallBracing//ShowPicture";
    }
}
