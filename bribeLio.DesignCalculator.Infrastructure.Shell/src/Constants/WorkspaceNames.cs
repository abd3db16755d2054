/*
 * Shell-namespace subclass of the interface WorkspaceNames type, adding nothing.
 */
namespace bribeLio.DesignCalculator.Infrastructure.Shell.Constants
{
    public class WorkspaceNames : bribeLio.DesignCalculator.Infrastructure.Interface.Constants.WorkspaceNames
    {
        public WorkspaceNames() {}
    }
}
