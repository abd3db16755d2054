/*
 * Shell-namespace subclass of the interface SmartPartNames type, adding no members.
 */
namespace bribeLio.DesignCalculator.Infrastructure.Shell.Constants
{
    public class SmartPartNames : bribeLio.DesignCalculator.Infrastructure.Interface.Constants.SmartPartNames
    {
        public SmartPartNames()
            : base()
        {
        }
    }
}
