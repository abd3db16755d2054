/*
 * Read-only view that the job presenter reads the bindable job and active wall line from.
 */
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Views.WallBracingView
{
    public interface IWallBracingView
    {
        BindableWallBracingProblem WallBracingProblem { get; }
        BindableWallLine ActiveWallLineProblem { get; }
        WallBracingSolutionCollection ActiveWallLineSolutions { get; }
    }
}
