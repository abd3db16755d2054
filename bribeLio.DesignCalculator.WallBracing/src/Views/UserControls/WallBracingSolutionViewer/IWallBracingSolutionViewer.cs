/*
 * Defines a view that exposes its current solution set, can be refreshed with a new set, and can
 * mark one solution as selected.
 */
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;


namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingSolutionViewer
{ 
    public interface IWallBracingSolutionViewer
    {
        WallBracingSolutionCollection BracingSolutions
        {
            get;
        }

        void Refresh(WallBracingSolutionCollection solutionSet);
        void SetSelectedSolution(WallBracingSolution selectedSolution);
    }
}
