/*
 * Shell-namespace subclass of the interface EntityNames type, adding no members.
 */
namespace bribeLio.DesignCalculator.Infrastructure.Shell.Constants
{
    public class EntityNames : bribeLio.DesignCalculator.Infrastructure.Interface.Constants.EntityNames
    {
        public EntityNames()
            : base()
        {
        }
    }
}
