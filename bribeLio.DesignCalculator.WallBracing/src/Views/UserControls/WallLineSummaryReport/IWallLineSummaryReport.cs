/*
 * Defines a report that takes a problem and redraws on RefreshView.
 */
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;


namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineSummaryReport
{ 
  public interface IWallLineSummaryReport
  {
    void RefreshView();

    WallBracingProblem WallBracingProblem { set; }
  }
}
