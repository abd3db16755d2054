/*
 * Workspace names, inherited unchanged from the infrastructure WorkspaceNames base class.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.Constants
{
    public class WorkspaceNames : Infrastructure.Interface.Constants.WorkspaceNames 
    {
    }
}
