/*
 * Adds no workspace names of its own; all of them come from the shared set.
 */
namespace bribeLio.DesignCalculator.WallBracing.Constants
{
    public class WorkspaceNames : bribeLio.DesignCalculator.WallBracing.Interface.Constants.WorkspaceNames
    {
    }
}
