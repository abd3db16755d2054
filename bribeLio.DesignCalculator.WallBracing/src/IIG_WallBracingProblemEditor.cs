/*
 * Defines an editor view that holds a plain WallBracingProblem and exposes its active wall line. A
 * presenter fills its choice lists through set-only collection properties. Wall lines can be added
 * or the active one removed through the view.
 */
using IRCWallBracingCalculator;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
namespace bribeLio.DesignCalculator.WallBracing
{
    public interface IIG_WallBracingProblemEditor
    {

        WallBracingProblem WallBracingProblem { get; set; }

        WallLine ActiveWallLine { get; }

        /// <summary>
        /// The option collections are set-only, so the editor receives them but offers no way to
        /// read them back.
        /// </summary>
        SeismicWindDesignCategoryCollection SeismicWindDesignCategories { set; }

        WallLineDimensionCollection WallLineDimensions { set; }

        WallHeightCollection WallHeights { set; }

        WallLocationCollection WallLocations { set; }

        ConditionSlashStoryCollection Conditions { set; }

        AlternateBracingCollection AlternateBracingOptions { set; }

        BooleanYesOrNoCollection SheathingOptions { set; }

        BooleanYesOrNoCollection VeneerOptions { set; }

        void AddNewWallLine(WallLine NewWallLine);

        void RemoveActiveWallLine();

    }
}
