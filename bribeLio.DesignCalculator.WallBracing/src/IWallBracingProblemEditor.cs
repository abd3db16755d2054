/*
 * Defines the editor that works on bindable copies of the problem and active wall line. Refresh
 * hands over a whole problem together with a wall-line index. The choice lists are pushed in
 * through set-only properties. The caller can also mark a selected solution and tell the editor
 * the problem state is saved.
 */
using IRCWallBracingCalculator;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing
{
    public interface IWallBracingProblemEditor
    {
        BindableWallBracingProblem WallBracingProblem { get; }

        /// <summary>
        /// The bindable problem and the index always come in a single call, never as separate
        /// settings.
        /// </summary>
        void Refresh(BindableWallBracingProblem wallBracingProblem, int currentActiveWallLineIndex);

        BindableWallLine ActiveWallLine { get; }

        SeismicWindDesignCategoryCollection SeismicWindDesignCategories { set; }

        WallLineDimensionCollection WallLineDimensions { set; }

        WallHeightCollection WallHeights { set; }

        WallLocationCollection WallLocations { set; }

        ConditionSlashStoryCollection Conditions { set; }

        AlternateBracingCollection AlternateBracingOptions { set; }

        BooleanYesOrNoCollection SheathingOptions { set; }

        BooleanYesOrNoCollection VeneerOptions { set; }

        void SetSelectedSolution(WallBracingSolution selectedSolution);

        void SetProblemState_Saved();
    }
}
